/*
 * Shows one BlockToPlot entry as a row, or a header row when TabOrder is -1, with buttons for
 * alignment, type and the FindLand toggle. In an item row, edits to Legend are written to the
 * entry's WDRegion name, saved to the registry and followed by a debounced call to
 * MyCommands.UpdateIfYouCan. The header row hides its per-item buttons, and its FindLand click
 * either resets or stores a setting and copies its colour to every row in AllLayouts.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Media;

namespace AutoToc
{
    public partial class DefineItem : UserControl
    {
        public static bool Vie = Defs.Vie();
        public BlockToPlot PT { get; set; }
        public string LayoutName { get; set; }
        public string TabOrder { get; set; }
        public string WDType { get; set; }
        public string kpath = Defs.kpath;
        public bool ReadOnly = false;
        /// <summary>
        /// Debounce timer: each Legend edit restarts it, so the update runs once, 300 ms after the
        /// last change.
        /// </summary>
        public System.Windows.Forms.Timer TimerUpdate = new System.Windows.Forms.Timer { Interval = 300 };
        /// <summary>
        /// Panel holding the rows; the header row's FindLand loop casts each child to DefineItem,
        /// so it must be set before that click.
        /// </summary>
        public StackPanel AllLayouts = null;
        public DefineItem(BlockToPlot _PT)
        {
            InitializeComponent(); 
            PT = _PT;
            // TabOrder -1 marks the header row, which shows an order label and hides the buttons
            // that only make sense for an item.
            if (PT.TabOrder == -1)
            {
                Type.Content = Vie ? "STT" : "Ord.";
                Legend.HorizontalContentAlignment = HorizontalAlignment.Center;
                Legend.Cursor = Cursors.Hand;
                bAlign.Visibility = Visibility.Hidden;
                bUp.Visibility = Visibility.Hidden;
                bDown.Visibility = Visibility.Hidden;
                bType.Visibility = Visibility.Hidden;
                // Columns 2 to 5 are set to zero width so the hidden buttons take no space.
                grMain.ColumnDefinitions[2].Width = new GridLength(0);
                grMain.ColumnDefinitions[3].Width = new GridLength(0);
                grMain.ColumnDefinitions[4].Width = new GridLength(0);
                grMain.ColumnDefinitions[5].Width = new GridLength(0);
            }
            else
            {
                TabOrder = PT.TabOrder.ToString();
                if (PT.IsMain)
                {
                    Type.Foreground = Brushes.Yellow;
                    Legend.Foreground = Brushes.Yellow;
                    FindLand.Foreground = Brushes.Yellow;
                    FindLand.Content = "🗝";
                    bAlign.Foreground = Brushes.Yellow;
                }

                Legend.TextChanged += (_s, _e) =>
                {
                    // Returning when the name already matches avoids a needless registry save and
                    // timer restart.
                    if (PT.WDRegion.Name == Legend.Text) { return; }
                    PT.WDRegion.Name = Legend.Text;
                    if (MyCommands.CurrentWDS != null) MyCommands.CurrentWDS.SaveRegistry(MyCommands._AutoTOC.LastBlock.Value);

                    TimerUpdate.Stop();
                    TimerUpdate.Start();
                };
            }
            // Example: ViewName "V1" and LayoutName "A3" give "V1 (A3)"; a null or empty ViewName
            // gives just "A3".
            LayoutName = PT.ViewName != null && PT.ViewName != "" ? PT.ViewName + " (" + PT.LayoutName + ")" : PT.LayoutName;
            bAlign.Content = _PT.Alignment; 
            TimerUpdate.Tick += TimerUpdate_Tick;
            this.DataContext = this;
        }

        private void TimerUpdate_Tick(object sender, EventArgs e)
        {
            // Stopping first makes each restart produce a single tick.
            TimerUpdate.Stop();
            MyCommands.UpdateIfYouCan();
        }
        public void ReDrawbType()
        {
            WDRegion wd = PT.WDRegion;
            // Precedence is Tag first, then a region whose extents have a value, and otherwise a
            // constant.
            if (wd.Tag != "" && wd.Tag != null)
            {
                bType.Content = "Tag";
                bType.Foreground = Brushes.Yellow;
                bType.ToolTip = "👆 Tag: " + wd.Tag + (Defs.vie ? " (Click để Thay đổi)" : " (Click here to edit)");
            }
            else if (cmdAssignRegions.HasValue(wd.Extents3d))
            {
                bType.Content = "Reg";
                bType.Foreground = Brushes.Lime;
                bType.ToolTip = "👆 Region: " + wd.Extents3d.ToString() + (Defs.vie ? " (Click để Thay đổi)" : " (Click here to edit)");
            }
            else
            {
                bType.Content = "Cons";
                bType.Foreground = Brushes.Orange;
                bType.ToolTip = "👆 Constant: " + wd.Value + (Defs.vie ? " (Click để Thay đổi)" : " (Click here to edit)");
            }
        }
        private void FindLand_Click(object sender, RoutedEventArgs e)
        {
            // The colour flips between yellow and gray, except while the button shows 🗙.
            if (FindLand.Content.ToString() != "🗙") FindLand.Foreground = FindLand.Foreground == Brushes.Yellow ? Brushes.Gray : Brushes.Yellow;
            if (PT.TabOrder == -1)
            {
                if (FindLand.Content.ToString() == "🗙")
                {
                    MyCommands.GKAT_Reset();
                }
                else
                {
                    // Yellow counts as on; the value is stored under kpath with the button's name
                    // as key.
                    lorlaVik.Regs.Set<bool>(kpath, FindLand.Name, FindLand.Foreground == Brushes.Yellow); // đánh dấu là Bật/Tắt Tìm Cấp Tự Đông
                    foreach (DefineItem item in AllLayouts.Children)
                    {
                        item.FindLand.Foreground = FindLand.Foreground;
                    }
                }
            }
        }
        private void bAlign_Click(object sender, RoutedEventArgs e)
        {
            // Cycles A, C, L, R and back to A; any other value is left unchanged.
            if (PT.Alignment == "A") PT.Alignment = "C";
            else if (PT.Alignment == "C") PT.Alignment = "L";
            else if (PT.Alignment == "L") PT.Alignment = "R";
            else if (PT.Alignment == "R") PT.Alignment = "A";
            bAlign.Content = PT.Alignment;
            // The region is only updated, saved and refreshed when the entry has one.
            if (PT.WDRegion != null)
            {
                PT.WDRegion.Alignment = PT.Alignment;
                if (MyCommands.CurrentWDS != null) MyCommands.CurrentWDS.SaveRegistry(MyCommands._AutoTOC.LastBlock.Value);
                MyCommands.UpdateIfYouCan();
            }
        }
    }
}
