/*
 * Hosts the window where the user loads a steel cut list, runs the plank-cutting calculation, and
 * then browses, searches and exports the best result. Input text arrives in the static datas field
 * from an Excel range or an Excel file. Load passes it, together with the combo-box settings, to
 * CutPlankExts.calculate_planks. WriteResult then binds the returned CutResult to the Results list
 * and the summary text blocks. Because BestCut and datas are static, they outlive the window: a
 * reopened window recalculates at once when datas is set, and BestCut can still be read after
 * closing. Search-box typing is debounced by TimerUpdate before FindByText highlights matching
 * pieces.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Windows.Media.Effects;
using System.Windows.Threading;
using System.IO;
using CutSteelResultReporter;

using ofd = System.Windows.Forms.OpenFileDialog;
using sfd = System.Windows.Forms.SaveFileDialog;
using jalviRen;
using lhMSG;
using System.ComponentModel;

namespace CutSteelResultReporter
{
    /// <summary>
    /// Interaction logic for CutResultWPF.xaml
    /// </summary>
    public partial class CutResultWPF : Window
    {
        /// <summary>
        /// Set to "Cancel" by bExit_Click; no other shown code writes it.
        /// </summary>
        public string ButtonClicked = "";
        /// <summary>
        /// Hard cap on loop passes in Load, so repeated calculation stops even if the result never
        /// settles.
        /// </summary>
        public static int attemptMax = 100000;
        /// <summary>
        /// Static, so imported input survives closing the window; Window_Loaded recalculates at
        /// once when it is already filled.
        /// </summary>
        public static string datas = "";

        /// <summary>
        /// Read only in Window_Loaded to show or collapse bDraw, so it must be set before the
        /// window loads.
        /// </summary>
        public bool InAutOCAD = true;

        /// <summary>
        /// Set to true only by BDraw_OnClick just before closing; BExit_OnClick resets it to false.
        /// </summary>
        public bool ShouldBeDrawn = false;

        public static SolidColorBrush ColorTitleBackground = (SolidColorBrush)(new BrushConverter().ConvertFrom(@"#FF2E3440"));
        public static SolidColorBrush ColorBackground = (SolidColorBrush)(new BrushConverter().ConvertFrom(@"#FF3B4453"));
        public static SolidColorBrush ColorForeground = (SolidColorBrush)(new BrushConverter().ConvertFrom(@"#FF89CBFA"));
        public static SolidColorBrush ColorForegroundGrey = (SolidColorBrush)(new BrushConverter().ConvertFrom(@"#FFD9DBDD"));
        public static SolidColorBrush PropertyTitle = (SolidColorBrush)(new BrushConverter().ConvertFrom(@"#FFd9dbdd"));
        public static SolidColorBrush PropertyValueEditable = (SolidColorBrush)(new BrushConverter().ConvertFrom(@"#fff5f5f5"));
        public static SolidColorBrush PropertyValueUnEditable = (SolidColorBrush)(new BrushConverter().ConvertFrom(@"#FF989da4"));

        private static string CopyRight = "vallaVan Vẽ nhanh, tạo 3D, shop và bóc khối lượng tự động!";

        /// <summary>
        /// Static with a private setter. Load replaces it, and the import and calculate handlers
        /// clear it. BExit_OnClick nulls it, while BDraw_OnClick leaves it set after closing.
        /// </summary>
        public static CutResult BestCut { get; private set; }

        /// <summary>
        /// Debounce timer for the search box: each keystroke restarts the 300 ms wait, so a search
        /// runs only after typing pauses.
        /// </summary>
        public System.Windows.Forms.Timer TimerUpdate = new System.Windows.Forms.Timer() { Interval = 300 };

        public CutResultWPF()
        {
            InitializeComponent();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            TitleBar.BD1.CornerRadius = new CornerRadius(0, 0, 5, 5);
            // Lets the custom title bar drag the window, since Grid_MouseDown calls DragMove.
            TitleBar.gbMain.MouseDown += (s, e1) => Grid_MouseDown(s, e1);
            MessageTitle.MouseLeftButtonUp += Address_MouseLeftButtonUp;
            Status.MouseLeftButtonUp += Address_MouseLeftButtonUp;

            // Only one standard bar length is offered; Load and the Excel export also fall back to
            // 11700 when the text does not parse.
            plankLength.ItemsSource = new List<double>() { 11700 };

            largerPercent.ItemsSource = new List<double>() { 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10 };
            PercentInc.ItemsSource = new List<double>() { 0, 2, 5, 10, 20, 30, 40, 50, 60, 70, 80, 90, 100, 200, 400, 500, 1000 };
            NoiThepD.ItemsSource = new List<double>() { 0, 5, 10, 20, 30, 40, 50 };
            Percent.ItemsSource = new List<double>() { 0, 5, 10, 20, 30, 40, 50 };
            MaxD.ItemsSource = new List<double>() { 0, 1, 2, 3, 4, 5, 6, 10, 12, 15, 20, 25, 30 };
            sawWidth.ItemsSource = new List<double>() { 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 12, 15, 20, 25, 30, 35, 40, 50 };
            LLuuKho.ItemsSource = new List<double>() { 0, 500, 1000, 1500, 2000, 3000, 5000, 11700 };

            DataContext = this;

            // Starts a fresh list of attempted results; WriteResult shows its Count as the total
            // number of attempts.
            CutPlankExts.Attempted = new List<CutResult>();
            foreach (var lb in new List<ComboBox>() { plankLength, sawWidth, largerPercent,
                Percent, PercentInc, MaxD, NoiThepD, LLuuKho,   })
            {
                // Restores each combo's last saved value through Regs.Get, passing the first
                // listed value as the default (11700 for plankLength, 0 for the others).
                lb.Text = (jalviRen.Regs.Get<string>("MIVELIA\\SCD", lb.Name, lb.ItemsSource.OfType<double>()
                    .FirstOrDefault().ToString()));
                // Saves a new choice only when an item is picked from the list; text typed by hand
                // is used by Load but not stored here.
                lb.SelectionChanged += (s1, e1) =>
                {
                    if (lb.SelectedItem != null)
                        jalviRen.Regs.Set("MIVELIA\\SCD", lb.Name, lb.SelectedItem.ToString());
                };
            }

            // The colour-code and search rows stay hidden until WriteResult has a result to show.
            grMaMau.Height = 0;
            grSearch.Height = 0;

            TimerUpdate.Tick += TimerUpdate_Tick;
            tbFind.TextChanged += TbFind_TextChanged;

            // Loads the Excel reader libraries from embedded resource bytes, and the resolve
            // handler supplies them again whenever the runtime cannot find them on disk.
            Assembly assembly = Assembly.Load(Properties.Resources.ExcelDataReader);
            assembly = Assembly.Load(Properties.Resources.ExcelDataReader_DataSet);
            AppDomain.CurrentDomain.AssemblyResolve += CurrentDomain_AssemblyResolve;

            
            bDraw.Visibility = InAutOCAD ? Visibility.Visible : Visibility.Collapsed;
            bDraw.Height = InAutOCAD ? 50 : 0;
            // A reopened window shows a result straight away when earlier input is still held in
            // the static datas.
            if (!string.IsNullOrEmpty(datas))
                Load(1, 1);
        }

        /// <summary>
        /// Maps a requested assembly to a resource key by swapping dots for underscores, e.g.
        /// "ExcelDataReader.DataSet" becomes "ExcelDataReader_DataSet". If no resource matches, the
        /// byte array is null and Assembly.Load throws, so the catch returns null and the runtime
        /// reports the load failure normally.
        /// </summary>
        private static Assembly CurrentDomain_AssemblyResolve(object sender, ResolveEventArgs args)
        {
            var assemblyName = new AssemblyName(args.Name).Name.Replace('.', '_');

            var resourceBytes = (byte[])Properties.Resources.ResourceManager.GetObject(assemblyName, Properties.Resources.Culture);
            try
            {
                return Assembly.Load(resourceBytes);
            }
            catch
            {
                return null;
            }
        }

        private void TbFind_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Stopping before starting resets the interval, so only the last of several quick
            // keystrokes leads to a search.
            TimerUpdate.Stop();
            TimerUpdate.Start();
        }

        private void TimerUpdate_Tick(object sender, EventArgs e)
        {
            // Stopped first so the search runs once per pause instead of every 300 ms.
            TimerUpdate.Stop();
            if (!string.IsNullOrEmpty(tbFind.Text))
                FindByText(tbFind.Text);
            TimerUpdate.Stop();
        }

        /// <summary>
        /// Repeats the calculation until attempt consecutive runs fail to beat the previous waste
        /// by more than 0.001, or attemptMax runs have passed. For example, with attempt 5 a run
        /// whose waste rises from 120.0 to 120.5 counts toward the five, and a run that drops to
        /// 119 resets the count to 0. Every caller shown passes attempt 1, so the loop runs once.
        /// randomtimes is handed straight to calculate_planks.
        /// </summary>
        private void Load(int attempt = 5, int randomtimes = 10)
        {
            var cfile = Path.Combine(AssemblyDirectory, "CutLength.txt");
            try
            {
                // Writes the bundled default cut list beside the assembly on first use; write
                // errors, such as a read-only folder, are swallowed so the calculation can still
                // go on.
                if (!File.Exists(cfile))
                {
                    File.WriteAllText(cfile, Properties.Resources.CutLength);
                }
            }
            catch
            {

            }
            // Without imported data, shows a message pointing to the Excel import and returns,
            // leaving the current result on screen.
            if (string.IsNullOrEmpty(datas))
            {
                lhMSG.MSG.Show($"Không có dữ liệu. Vui lòng dùng chức năng 'Đọc bảng Excel' để nhập dữ liệu!",
                    Defs.Caption, MessageBoxButton.OK);
                return;
            }
            // Load the planks file or use default resource
            int undone = 0;
            int done = 0;
            while (done < attempt && undone < attemptMax)
            {

                undone++;

                // datas was checked as non-empty above, so the first branch of this conditional is
                // taken; the file and resource branches apply only if that check changes.
                var tryBestCut = CutPlankExts.calculate_planks(!string.IsNullOrEmpty(datas) ? datas : (File.Exists(cfile) ? File.ReadAllText(cfile)
                      : Properties.Resources.CutLength),
                    jalviRen.Regs.ToDouble(largerPercent.Text), jalviRen.Regs.ToDouble(Percent.Text),
                    jalviRen.Regs.ToDouble(PercentInc.Text), jalviRen.Regs.ToDouble(this.NoiThepD.Text),
                    jalviRen.Regs.ToDouble(this.LLuuKho.Text),
                    jalviRen.Regs.ToDouble(this.sawWidth.Text), jalviRen.Regs.ToDouble(this.plankLength.Text, 11700),
                    randomtimes);
                // A null result aborts without calling WriteResult, so the previous display stays.
                if (tryBestCut == null)
                {
                    return;
                }
                if (BestCut != null)
                {
                    if (BestCut.WastedWeight <= tryBestCut.WastedWeight + 0.001)
                        done++;
                    else
                        done = 0;
                }
                else
                    done = 0;
                // Each run's result replaces BestCut whether or not it is better; the done counter
                // only decides when to stop.
                BestCut = tryBestCut;

                if (attempt == 1)
                    break;

            }

            WriteResult(BestCut);
        }

        /// <summary>
        /// Binds the planks to the Results list and fills three summary lines: total with
        /// per-diameter counts, waste with its share, and attempt number. The parameter shadows the
        /// static BestCut.
        /// </summary>
        private void WriteResult(CutResult BestCut)
        {
            if (BestCut == null || BestCut.Planks == null || BestCut.Planks.Count == 0)
            {
                tbResults.Text = "No result found!";
                return;
            }
            Results.ItemsSource = BestCut.Planks;
            Results.DataContext = Results;
            // Distinct diameters, largest first, fix the order of the per-diameter summary.
            var diams = BestCut.Planks.Select(p => p.diameter).Distinct()
                .OrderBy(x => -x).ToList();

            double totalLength = BestCut.Planks.Sum(x => x.TotalCount *
                    x.GetWeight(-1));
            // Builds text such as "TL: 5400 / 12D20,8D16" by summing TotalCount over planks whose
            // diameter matches within 0.001.
            tbSuDung.Text = "TL: " + totalLength.ToString("0")
                + " / " + string.Join(",", diams.Select(x => $"{BestCut.Planks.Where(x1 => x1.diameter.Eq(x, 0.001)).Sum(x1 => (double)x1.TotalCount).ToString()}D{x.ToString("0")}"));
            // The "0.000%" format multiplies by 100, so a waste of 12.5 against a total of 1000
            // shows as "(~ 1.250%)".
            tbHaoHut.Text = "Hao phí: " + BestCut.WastedWeight.ToString("0.00")
                + "(" + (BestCut.WastedWeight / totalLength).ToString("~ 0.000%") + ")";
            tbResults.Text = "No" + BestCut.Index.ToString() + "/" + CutPlankExts.Attempted.Count.ToString() + " wasted="
                + BestCut.WastedWeight.ToString("0.00") + (BestCut == null ? "" : BestCut.WastedWeight.ToString("/0.00"));

            grMaMau.Height = 35;
            grSearch.Height = 35;
        }

        private void Address_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
            MSG.Start("https://www.cadvendor.example");
        }

        private void Window_Closing(object sender, System.ComponentModel.CancelEventArgs e)
        {

        }

        private void bExit_Click(object sender, RoutedEventArgs e)
        {
            ButtonClicked = "Cancel";
            this.Close();
        }

        private void TextBlock_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {

            this.Close();
        }

        private void Grid_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.LeftButton == MouseButtonState.Pressed)
            {
                this.DragMove();
            }
        }

        private void Window_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Escape)
            {
                this.Close();
            }
        }

        private void lbSettings_MouseLeftButtonUp(object sender, MouseButtonEventArgs e)
        {
        }

        public string AssemblyDirectory
        {
            get
            {
                // CodeBase is a file URI, so the path is unescaped before taking its directory;
                // for example, "%20" becomes a space.
                string codeBase = Assembly.GetExecutingAssembly().CodeBase;
                UriBuilder uri = new UriBuilder(codeBase);
                string path = Uri.UnescapeDataString(uri.Path);
                return Path.GetDirectoryName(path);
            }
        }

        /// <summary>
        /// Resets the attempt list and BestCut before one three-pass calculation. The 10- and
        /// 100-pass handlers keep both, so their attempt numbering continues from earlier runs.
        /// </summary>
        private void bCalculate_Click(object sender, RoutedEventArgs e)
        {
            if (MSG.Show("Bạn có chắc muốn tính toán với " + 3
                + " lần thử không?", Defs.Caption, MessageBoxButton.YesNo) == MessageBoxResult.No)
            {
                return;
            }

            CutPlankExts.Attempted = new List<CutResult>();
            BestCut = null;
            Load(1, 3);
        }

        private void bCalculate10_Click(object sender, RoutedEventArgs e)
        {
            if (MSG.Show("Bạn có chắc muốn tính toán với " + 10
                + " lần thử không?", Defs.Caption, MessageBoxButton.YesNo) == MessageBoxResult.No)
            {
                return;
            }
            Load(1, 10);
        }

        private void bCalculate100_Click(object sender, RoutedEventArgs e)
        {
            if (MSG.Show("Bạn có chắc muốn tính toán với " + 100
                + " lần thử không?", Defs.Caption, MessageBoxButton.YesNo) == MessageBoxResult.No)
            {
                return;
            }
            Load(1, 100);
        }

        /// <summary>
        /// Runs one single-pass calculation without asking, after clearing the attempt list;
        /// BestCut is kept but then replaced by Load.
        /// </summary>
        private void bCalculate01_Click(object sender, RoutedEventArgs e)
        {
            CutPlankExts.Attempted = new List<CutResult>();
            Load(1, 1);
        }

        /// <summary>
        /// Only buttons whose caption holds a bracketed name trigger a search. If the box already
        /// shows that name, setting Text again would raise no TextChanged, so FindByText is called
        /// directly. Otherwise the timer is stopped and the new text starts a fresh debounced
        /// search.
        /// </summary>
        private void Button_Click(object sender, RoutedEventArgs e)
        {
            string content = (sender as Button).Content?.ToString() ?? "";
            if (content.Contains("[") && content.Contains("]"))
            {
                var name = content.GetName();
                if (!tbFind.Text.Eq(name))
                {
                    TimerUpdate.Stop();
                    tbFind.Text = name;
                }
                else
                    FindByText(name);
            }
        }

        /// <summary>
        /// Highlights every result button whose name matches the query, with any ".F" removed from
        /// both sides, and shows a position summary in btCurrentPlank. All borders are cleared
        /// first, so only the newest matches stay red.
        /// </summary>
        private void FindByText(string stnum0)
        {
            Button first = null;
            string stnum = stnum0.Replace(".F", "");
            Plank plank = null;
            var bts = Results.FindVisualChildren<Button>().ToList();
            if (bts.Count() > 0)
            {
                List<object> objes = new List<object>();
                int count = 0;
                List<string> ds = new List<string>();
                foreach (Button bt in bts)
                {
                    bt.BorderBrush = Brushes.Transparent;
                    var content = bt.Content?.ToString() ?? "";
                    var cname = content.GetName().Replace(".F", "");
                    if (cname.Eq(stnum))
                    {
                        if (first == null) first = bt;
                        // Multiplier for this piece: the count of the Plank bound to the enclosing
                        // StackPanel, or else a positive number read from the nearest Grid's
                        // tbCount, or else 1.
                        int c = 1;
                        var parent = bt.GetParentControl<StackPanel>();
                        if (parent != null)
                        {
                            var pl = parent.DataContext as Plank;
                            if (pl != null)
                            {
                                c = pl.count;
                                plank = pl;
                            }
                            else
                            {
                                var pa = parent.GetParentControl<Grid>();
                                if (pa != null)
                                {
                                    object any = pa.DataContext;
                                    var tbPlankCount = pa.FindChild<TextBlock>("tbCount");
                                    if (tbPlankCount != null)
                                    {
                                        var c1 = jalviRen.Regs.ToInt(tbPlankCount.Text, 1);
                                        if (c1 > 0)
                                            c = c1;
                                    }
                                }
                            }
                        }
                        count += jalviRen.Regs.ToInt(content.GetCount(), 1) * c;
                        ds.Add($"{jalviRen.Regs.ToInt(content.GetCount(), 1)}x{c}");
                        objes.Add(bt);
                    }
                }
                // When a result exists, the tally taken from the visible buttons is discarded and
                // rebuilt from BestCut. An exact name match on 4 bars with 3 pieces each adds 12
                // and lists "3x4x[bar]". Matches found only after removing ".F" are listed first
                // but not added to the count.
                if (BestCut != null)
                {
                    count = 0;
                    ds.Clear();
                    foreach (Plank planki in BestCut.Planks)
                    {
                        Plank confirmed = planki.Cuts.FirstOrDefault(x => x.Name.Eq(stnum));
                        if (confirmed != null)
                        {
                            count += confirmed.count * planki.count;
                            ds.Add($"{confirmed.count}x{planki.count}x[{planki.Name}]");

                        }
                        else
                        {
                            confirmed = planki.Cuts.FirstOrDefault(x => x.Name.Replace(".F", "").Eq(stnum));
                            if (confirmed != null)
                            {
                                ds.Insert(0, $"{confirmed.count}x{planki.count}[{planki.Name}]");

                            }
                        }
                    }
                }
                // Produces text such as "Vị trí: 12(3x4x[B1]+2x1x[B2])"; only this string is shown
                // on btCurrentPlank.
                string st = "Vị trí: " + count.ToString() + "(" + string.Join("+", ds) + ")";
                string sst = st;
                if (stnum0.Any(".F"))
                    sst += "\n\n(Chiều dài thanh thép kéo dài ="
                        + plank?.realLength + "mm)";

                if (stnum0.Any(".LK"))
                {
                    sst += "\n\n (Thanh thép Lưu kho)";
                }
                if (stnum0.Any(".W"))
                {
                    sst += "\n\n (Thanh thép Hao phí)";

                }
                if (objes.Count > 0)
                {
                    foreach (object bt in objes)
                    {
                        if (bt is Button b)
                        {
                            b.BorderThickness = new Thickness(2);
                            b.BorderBrush = Brushes.Red;
                        }
                    }
                }
                btCurrentPlank.Content = st;
                // Takes the first match's background so the summary carries the colour of the
                // found piece; it becomes null when nothing matched.
                btCurrentPlank.Background = first?.Background;
                if (plank != null)
                {
                    // Shows the diameter of the last matched plank that had a bound Plank.
                    tbDK.Text = plank.diameter.ToString("0");
                }
            }
        }

        private void bExportExcel_Click(object sender, RoutedEventArgs e)
        {
            if (BestCut == null || BestCut.Planks == null || BestCut.Planks.Count == 0)
            {
                MSG.Show("Không có kết quả nào để xuất ra Excel!", Defs.Caption, MessageBoxButton.OK);
                return;
            }
            try
            {
                // Fallbacks of 11700 and 30 are used when the bar length or NoiThepD text does not
                // parse; any export exception is shown to the user instead of propagating.
                BestCut.ExportToExcel(jalviRen.Regs.ToDouble(this.plankLength.Text, 11700),
                    jalviRen.Regs.ToDouble(this.NoiThepD.Text, 30));
            }
            catch (Exception ex)
            {
                MSG.Show($"Lỗi khi xuất ra Excel: {ex.Message}", Defs.Caption, MessageBoxButton.OK);
            }
        }

        private void bSample_Click(object sender, RoutedEventArgs e)
        {
            ExportExcelResultExts.ExportSampleToExcel();
        }

        private void bRead_Click(object sender, RoutedEventArgs e)
        {
            // Asks for a four-column Excel range: mark, diameter, length and quantity. A null
            // table means the selection was abandoned, and the handler does nothing.
            dynamic table = ImportExcelDatas.GetRange("Vui lòng chọn vùng dữ liệu cần đọc từ Excel (Chỉ gồm 4 cột)" +
                "\nSỐ HIỆU | ĐƯỜNG KÍNH | CHIỀU DÀI | SỐ LƯỢNG", "CutSteelResultReporter");
            if (table != null)
            {
                datas = table.GetItems();
                if (string.IsNullOrEmpty(datas))
                {
                    MSG.Show($"Không có dữ liệu nào được đọc từ Excel!", Defs.Caption, MessageBoxButton.OK);
                    return;
                }
                // New input invalidates the old result and the attempt list before a single-pass
                // calculation.
                BestCut = null;
                CutPlankExts.Attempted = new List<CutResult>();
                Load(1, 1);
            }
        }

        private void bReadExFile_Click(object sender, RoutedEventArgs e)
        {
            // Takes the first path returned for the Excel filter and exits silently when it is
            // missing or no longer on disk.
            var p = Files.GetPath("MIVELIA\\SCD", "XLSPath",
                false, "", "", "Excel file (*.xls;*.xlsx)|*.xls;*.xlsx|All files (*.*)|*.*")
                ?.FirstOrDefault();
            if (string.IsNullOrEmpty(p) || !File.Exists(p))
                return;
            datas = ImportExcelDatas.GetDatasFromFile(p);
            if (string.IsNullOrEmpty(datas))
            {
                MSG.Show($"Không có dữ liệu nào được đọc từ Excel!", Defs.Caption, MessageBoxButton.OK);
                return;
            }
            BestCut = null;
            CutPlankExts.Attempted = new List<CutResult>();
            Load(1, 1);
        }

        private void BDraw_OnClick(object sender, RoutedEventArgs e)
        {
            // Leaves the static BestCut set, so it can still be read after the window closes.
            this.ShouldBeDrawn = true;
            Close();
        }

        private void BExit_OnClick(object sender, RoutedEventArgs e)
        {
            // Clears BestCut as well as ShouldBeDrawn, so nothing is left behind to draw after
            // this exit.
            ShouldBeDrawn = false;
            BestCut = null;
            Close();
        }

    }


}
