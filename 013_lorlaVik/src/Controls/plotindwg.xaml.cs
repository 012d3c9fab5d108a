/*
 * Builds a WPF panel of plot settings and two buttons that start plotting in the current drawing.
 * When the control loads, it adds combo-box rows to grE2. Each row's starting value comes from
 * Regs.Get under kpath, and its choices come from PlottingExtensions. Two text-change handlers
 * link the rows: the printer choice refills the paper list, and the OverWrite choice shows or
 * hides three rows. Both buttons pass kpath and MaxPages to PlotInTheSameDWG.PublishCurrent.
 */
using lorlaVik.AutoCad;
using lorlaVik.WPFs;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Interaction logic for PlotInDWG.xaml
    /// </summary>
    public partial class PlotInDWG : lhPropertyBase
    {
        /// <summary>
        /// These placeholders are replaced in UserControl_Loaded by cbPTcmd and cbPBcmd.
        /// </summary>
        public DarkButton PT = new DarkButton();
        public DarkButton PB = new DarkButton();
        /// <summary>
        /// Keyed by the same value name used for the registry lookup. PlotPreview, OverWrite and
        /// PlotCentered are not added here.
        /// </summary>
        public Dictionary<string, Control> InputPros = new Dictionary<string, Control>();
        public Dictionary<string, Control> OutputPros = new Dictionary<string, Control>();
        /// <summary>
        /// Each combo box here is a placeholder that UserControl_Loaded replaces with the row
        /// returned by AddProperty. The lambdas read these fields when they fire, so they see the
        /// replaced rows.
        /// </summary>
        DarkCombobox OverWrite = new DarkCombobox();
        DarkCombobox PlotPreview = new DarkCombobox();
        DarkCombobox PlotConfigName = new DarkCombobox();
        DarkCombobox CanonMediaName = new DarkCombobox();
        DarkCombobox PlotSytle = new DarkCombobox();
        DarkCombobox ScaleFactor = new DarkCombobox();
        DarkCombobox PlotCentered = new DarkCombobox();

        public PlotInDWG()
        {
            InitializeComponent();
            // Set before Loaded runs, because every row and both button calls read it.
            kpath = @"MIVELIA\Common\Plottings";
        }

        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            PT = cbPTcmd;
            PB = cbPBcmd;

            // Post-incremented in each AddProperty call, so rows appear in the order they are
            // added, starting at 0.
            int i = 0;
            var x = "PlotConfigName";
            var plotters = PlottingExtensions.GetPlotters();
            plotters.Remove("None");
            PlotConfigName = grE2.AddProperty<DarkCombobox>(i++, "Máy in thay thế", "Lựa chọn máy in", x, Regs.Get(kpath, x, "DWG to PDF.pc3"), false, false, plotters.ToArray());
            PlotConfigName.kpath = kpath;
            // When the printer text changes, the paper list is reloaded for the new printer. The
            // current paper stays selected if the new list has it; otherwise the first entry is
            // selected. For example, with "A3" selected, switching to a printer that lacks "A3"
            // selects index 0.
            PlotConfigName.TB.TextChanged += (s1, e1) => {
                var tam = CanonMediaName.CBList.Text;
                var medianames = PlottingExtensions.GetMedianames(PlotConfigName.TB.Text);
                CanonMediaName.CBList.ItemsSource = medianames;
                if (!medianames.Contains(tam)) CanonMediaName.CBList.SelectedIndex = 0;
            };
            InputPros.Add(x, PlotConfigName);

            x = "CanonMediaName";
            // Fills the paper choices for the printer text the row starts with.
            var canonMediaNames = PlottingExtensions.GetMedianames(PlotConfigName.TB.Text);

            CanonMediaName = grE2.AddProperty<DarkCombobox>(i++, "Khổ giấy thay thế", "Lựa chọn khổ giấy", x, Regs.Get(kpath, x, "A3"), false, false, canonMediaNames.ToArray());
            CanonMediaName.kpath = kpath;
            InputPros.Add(x, CanonMediaName);

            x = "PlotPreview";
            PlotPreview = grE2.AddProperty<DarkCombobox>(i++, "Xem trước khi in", "Preview before plotting", x, Regs.Get(kpath, x, "Yes"), false, false, "Yes", "No");
            PlotPreview.kpath = kpath;

            x = "OverWrite";
            OverWrite = grE2.AddProperty<DarkCombobox>(i++, "Đặt lại Cấu hình in", "Yes: Ghi đè cấu hình in trong bản vẽ\nNo: Cấu hình in có sẵn trong bản vẽ", x, Regs.Get(kpath, x, "Yes"), false, false, "Yes", "No");
            OverWrite.kpath = kpath;
            // When the text counts as true under IsTrue, the PlotStyle, ScaleFactor and
            // PlotCentered rows are shown; otherwise they are hidden.
            OverWrite.TB.TextChanged += (s1, e1) => {
                var ischeck = OverWrite.TB.Text.IsTrue();
                PlotSytle.ShowThisRow(ischeck);
                ScaleFactor.ShowThisRow(ischeck);
                PlotCentered.ShowThisRow(ischeck);
            };

            x = "PlotStyle";
            var plotstylenames = PlottingExtensions.GetPlotstyles();
            // Guarantees a "None" choice at the top of the list.
            if (!plotstylenames.Contains("None")) plotstylenames.Insert(0, "None");
            // Only file names are offered, not full paths.
            PlotSytle = grE2.AddProperty<DarkCombobox>(i++, "Nét in PlotStyle", "Lựa chọn PlotStyle", x, Regs.Get(kpath, x, ""), false, false, plotstylenames.Select(p => System.IO.Path.GetFileName(p)).ToArray());
            PlotSytle.kpath = kpath;
            InputPros.Add(x, PlotSytle);
            
            x = "ScaleFactor";
            var scalefactors = new List<string> { "None", "Fit to paper","1.0", "2.0", "5.0", "10.0", "20.0" };
            var Historyscalefactors = Regs.GetStrings(kpath + @"\HistoryScaleFactor");
            // Stored history values are added after the built-in scales, and duplicates are
            // skipped. A stored "3.0" becomes the eighth choice.
            foreach (var item in Historyscalefactors) if (!scalefactors.Contains(item)) scalefactors.Add(item);
            ScaleFactor = grE2.AddProperty<DarkCombobox>(i++, "Tỉ lệ in Scale 1/", "Lựa chọn tỉ lệ", x, Regs.Get(kpath, x, "None"), false, true, scalefactors.ToArray());
            ScaleFactor.bRemoveAvaiable = true;
            ScaleFactor.kpath = kpath;
            // Same registry key that the history list at the top was read from.
            ScaleFactor.HistoryPath = kpath + @"\HistoryScaleFactor";
            InputPros.Add(x, ScaleFactor);

            x = "PlotCentered";
            PlotCentered = grE2.AddProperty<DarkCombobox>(i++, "Căn giữa khung in", "", x, Regs.Get(kpath, x, "Yes"), false, false, "None", "Yes", "No");
            PlotCentered.kpath = kpath;
            grThong_ke_thua_dat.E0.Visibility = Visibility.Hidden;
            gbMain.AssignExpander(kpath, grE2);
        }

        private void cbPTcmd_Click(object sender, RoutedEventArgs e)
        {
            // This button passes FindAll; the other button differs only by passing None.
            PlotInTheSameDWG.PublishCurrent(PlotInTheSameDWG.FindWhat.FindAll, kpath, MaxPages);
        }

        private void cbPBcmd_Click(object sender, RoutedEventArgs e)
        {
            PlotInTheSameDWG.PublishCurrent(PlotInTheSameDWG.FindWhat.None, kpath, MaxPages);
        }

        /// <summary>
        /// Page limit handed to both PublishCurrent calls.
        /// </summary>
        public int MaxPages = 2;
    }
}
