/*
 * Keeps DarkCombobox drop-downs in step with the active drawing by subscribing handlers to the
 * document manager's DocumentActivated event. Each time a drawing becomes active, a handler reads
 * the block, layer or dimension-style names from that document and rebinds each combobox's
 * ItemsSource to them. When the combobox's current selection is not among the new names, it is
 * merged into a sorted copy of the list so the choice survives the switch. The handlers capture
 * the comboboxes they were given, and nothing here removes them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Windows;
using System.Windows;
using Autodesk.AutoCAD.DatabaseServices;
using System.Windows.Controls;
using System.Windows.Media;
using DataGrid = System.Windows.Controls.DataGrid;
using Autodesk.AutoCAD.EditorInput;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;
using Autodesk.AutoCAD.Internal;
using Autodesk.AutoCAD.GraphicsInterface;

namespace lorlaVik.Controls
{
    static public class PaletteSetExtensions
    {
        /// <summary>
        /// Each call attaches another handler, so calling this twice for the same comboboxes
        /// refreshes them twice on every activation.
        /// </summary>
        static public void AssignLayerListChange(this UserControl control, params DarkCombobox[] dcbs)
        {
            var docs = Application.DocumentManager;
            docs.DocumentActivated += (s, e) =>
            {
                var dm = Application.DocumentManager;
                if (dm.MdiActiveDocument != null)
                {
                    // The names are fetched once per activation and shared by every combobox
                    // passed in.
                    var nitems = dm.MdiActiveDocument.GetLayerNames("");
                    foreach (var item in dcbs)
                    {
                        var curr = item.CBList.SelectedItem as string;
                        // A selection that is missing from the new drawing is kept rather than
                        // dropped: a fresh list built from the drawing's names plus that selection
                        // is sorted and bound, so the user's choice stays visible.
                        if (!nitems.Contains(curr))
                        {
                            var olist = new List<string> { nitems };
                            olist.Add(curr);
                            olist.Sort();
                            item.CBList.ItemsSource = olist;
                        }
                        else item.CBList.ItemsSource = nitems;
                    }
                }
            };
        }
        static public void AssignBlockListChange(this UserControl control, params DarkCombobox[] dcbs)
        {
            var docs = Application.DocumentManager;
            docs.DocumentActivated += (s, e) =>
            {
                var dm = Application.DocumentManager;
                if (dm.MdiActiveDocument != null)
                {
                    var nitems = dm.MdiActiveDocument.GetBlockNames("");
                    foreach (var item in dcbs)
                    {
                        // The colour is reset to white before each check so a combobox that was
                        // red for the previous drawing clears once its block exists again.
                        item.CBList.Foreground = Brushes.White;
                        var curr = item.CBList.SelectedItem as string;
                        if (!nitems.Contains(curr))
                        {
                            var olist = new List<string> { nitems };
                            olist.Add(curr);
                            olist.Sort();
                            item.CBList.ItemsSource = olist;
                            // Red marks a selected block that the newly active drawing does not
                            // define.
                            item.CBList.Foreground = Brushes.Red;
                        }
                        else item.CBList.ItemsSource = nitems;
                    }
                }
            };
        }
        /// <summary>
        /// Handles a single combobox without the red highlighting that the multi-combobox block
        /// overload applies.
        /// </summary>
        static public void AssignBlockListChange(this DarkCombobox d)
        {
            var docs = Application.DocumentManager;
            docs.DocumentActivated += (s, e) =>
            {
                var dm = Application.DocumentManager;
                if (dm.MdiActiveDocument != null)
                {
                    var nitems = dm.MdiActiveDocument.GetBlockNames("");
                    var curr = d.CBList.SelectedItem as string;
                    if (!nitems.Contains(curr))
                    {
                        var olist = new List<string> { nitems };
                        olist.Add(curr);
                        olist.Sort();
                        d.CBList.ItemsSource = olist;
                    }
                    else d.CBList.ItemsSource = nitems;
                }
            };
        }
        /// <summary>
        /// The name source is chosen by tp, defaulting to block names.
        /// </summary>
        static public void AssignListChange(this DarkCombobox d,AutoCad.TBType tp = AutoCad.TBType.Block)
        {
            var docs = Application.DocumentManager;
            docs.DocumentActivated += (s, e) =>
            {
                var dm = Application.DocumentManager;
                if (dm!=null && dm.MdiActiveDocument != null)
                {
                    // For a TBType value not handled by the switch the list stays empty, so the
                    // current selection never matches and the combobox is reduced to that one
                    // entry.
                    var nitems = new List<string>();
                    switch (tp)
                    {
                        case AutoCad.TBType.Block:
                            nitems = dm.MdiActiveDocument.GetBlockNames("");
                            break;
                        case AutoCad.TBType.Layer:
                            nitems = dm.MdiActiveDocument.GetLayerNames("");
                            break;
                        case AutoCad.TBType.DimStyle:
                            nitems = dm.MdiActiveDocument.GetDimStyleNames("");
                            break;
                    }
                    var curr = d.CBList.SelectedItem as string;
                    if (!nitems.Contains(curr))
                    {
                        var olist = new List<string> { nitems };
                        olist.Add(curr);
                        olist.Sort();
                        d.CBList.ItemsSource = olist;
                    }
                    else d.CBList.ItemsSource = nitems;
                }
                
            };
        }
    }
}
