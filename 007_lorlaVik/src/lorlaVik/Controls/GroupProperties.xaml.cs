/*
 * A WPF user control that groups property controls, exposes its labels as text properties, and can
 * refresh its children when its expander loses focus. Each string property writes one label's
 * content and tooltip together. AssignExpander wires EX.LostFocus. While GMain is visible, the
 * handler copies each child's string value into its tooltip and value, then arms that child's
 * timer to run Update. Update reloads each child, refreshes its UI and rewrites its kpath.
 * HideExtraRow collapses the first rows of GMain and GR and moves WR to row 0 or 1.
 */
using System;
using System.Windows.Controls;
using System.Windows;
using System.Collections.Generic;

namespace lorlaVik.Controls
{
    /// <summary>
    /// Lógica de interacción para GroupProperties.xaml
    /// </summary>
    public partial class GroupProperties : UserControl
    {
        /// <summary>
        /// Each string property below reads and writes one of these labels.
        /// </summary>
        public Label lbToc, lbTitle, lbShortCut, lbShortCut1, lbShortCut2, lbExtra;

        public string? Toc
        {
            // Concatenating with "" makes a null Content read as an empty string. The setter keeps
            // the tooltip equal to the shown text.
            get => lbToc.Content + ""; set
            {
                lbToc.Content = value;
                lbToc.ToolTip = value;
            }
        }

        public string? Title
        {
            get => lbTitle.Content + ""; set
            {
                lbTitle.Content = value;
                lbTitle.ToolTip = value;
            }
        }

        public string? ShortCut
        {
            get => lbShortCut.Content + ""; set
            {
                lbShortCut.Content = value;
                lbShortCut.ToolTip = value;
            }
        }

        public string? ShortCut1
        {
            get => lbShortCut1.Content + ""; set
            {
                lbShortCut1.Content = value;
                lbShortCut1.ToolTip = value;
            }
        }

        public string? ShortCut2
        {
            get => lbShortCut2.Content + ""; set
            {
                lbShortCut2.Content = value;
                lbShortCut2.ToolTip = value;
            }
        }

        public string? Extra
        {
            get => lbExtra.Content + ""; set
            {
                lbExtra.Content = value;
                lbExtra.ToolTip = value;
            }
        }

        public Grid GR { get; set; }
        public Grid GMain { get; set; }
        public Grid GMain1 { get; set; }
        public ThinExpander? EX { get; set; }
        public Grid WR { get; set; }

        /// <summary>
        /// Forwards EX.IsExpanded despite the name. EX must be set before this is read or written,
        /// because the property does not check for null.
        /// </summary>
        public bool ExNotVisibility
        {
            get => EX.IsExpanded; set
            {
                EX.IsExpanded = value;
            }
        }

        /// <summary>
        /// Set to true only by HideExtraRow when last is true.
        /// </summary>
        public bool NotMarginExtraRow { get; set; }

        public Visibility ExVisibility
        {
            get => EX.Visibility; set
            {
                EX.Visibility = value;
            }
        }

        public Visibility TitleVisibility
        {
            get => lbTitle.Visibility; set
            {
                lbTitle.Visibility = value;
            }
        }

        public Visibility ShortCutVisibility
        {
            get => lbShortCut.Visibility; set
            {
                lbShortCut.Visibility = value;
            }
        }

        /// <summary>
        /// The handler is attached only when EX is not null. Each call attaches one more handler.
        /// Both local functions capture kpath.
        /// </summary>
        public void AssignExpander(string kpath)
        {
            void Update(object sender, RoutedEventArgs e)
            {
                // GMain and GMain1 are searched the same way, so controls in either grid are
                // refreshed.
                foreach (var child in new FrameworkElement[] { GMain, GMain1 })
                {
                    var q = child.ReadProperties(kpath);
                    foreach (var gr in q)
                    {
                        gr.ReadProperties();
                        gr.UpdateUI();

                        string kpath1 = gr.kpath;

                        // Example: with kpath "A\B" and a child kpath "A\B\C", LastIndexOf returns
                        // 3. The first Remove leaves "\C" and the second leaves "C". A child
                        // outside kpath instead gets its kname appended: "X\Y" with kname "Z"
                        // becomes "X\Y\Z".
                        if (kpath1.StartsWith(kpath))
                        {
                            kpath1 = kpath1.Remove(0, kpath1.LastIndexOf('\\')).Remove(0, 1);
                        }
                        else
                        {
                            kpath1 = kpath1 + "\\" + gr.kname;
                        }
                        var kval = kpath1.Split('\\');

                        // UpdateKpath runs once per segment, always with the same new path. Only
                        // the segment argument changes, so the last segment is the one passed
                        // last.
                        foreach (var ks in kval)
                        {
                            gr.UpdateKpath(kpath1, ks);
                        }
                    }
                }
            }

            void ELostFocus(object sender, RoutedEventArgs e)
            {
                // Nothing is written back while GMain is hidden.
                if (GMain.Visibility == Visibility.Visible)
                {
                    var ex = (ThinExpander)sender;

                    foreach (var child in new FrameworkElement[] { GMain, GMain1 })
                    {
                        var q = child.ReadProperties(kpath);
                        foreach (var gr in q)
                        {
                            var ss = gr.ReadProperty<string>();
                            // A null result fails the pattern test, so a child without a string
                            // value keeps its tooltip and value.
                            if (ss is string)
                            {
                                gr.ToolTip = ss.ToString();
                                gr.SetValue(ss.ToString());
                            }

                            // The lambda ignores the timer's arguments and calls Update with the
                            // expander as sender. AssyncTimerUpdate wires the handler only on a
                            // control's first call; later calls restart the interval.
                            gr.AssyncTimerUpdate((x, y) => Update(ex, new RoutedEventArgs()));
                        }
                    }
                }
            }

            if (EX != null)
            {
                EX.LostFocus += ELostFocus;
            }
        }

        public void HideExtraRow(bool last)
        {
            // The layout is left alone when the extra label is already collapsed.
            if (lbExtra.Visibility == Visibility.Collapsed)
            {
                return;
            }
            // Both branches collapse the first row of GMain and GR. last puts WR on row 0 and
            // raises NotMarginExtraRow; otherwise WR goes to row 1.
            if (last)
            {
                this.GMain.HideThisRow();
                this.GR.HideThisRow();
                this.WR.SetValue(Grid.RowProperty, 0);
                this.NotMarginExtraRow = true;
            }
            else
            {
                this.GMain.HideThisRow();
                this.WR.SetValue(Grid.RowProperty, 1);
                this.GR.HideThisRow();
            }
        }
    }
}
