/*
 * Builds two AutoCAD palette sets and keeps a quick-properties panel in step with the drawing's
 * pickfirst selection. The first palette's constructor loads the saved settings object from the
 * active drawing's database, creating and initialising a new one when none is stored, and hooks
 * the document's implied-selection event. It repeats both steps each time another document is
 * activated. On each selection change the handler reads the picked objects into segments, fills
 * every synchronised property control with the shared value or *VARIES*, and records those values
 * in LastValues. Pressing Return in a field or editing the base level calls Sync, which sends only
 * the changed properties to BRTSync.SyncPipeProperties as name/value pairs.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using lorlaVik.AutoCad;
using lorlaVik;
using System.Data;
using System.Windows.Interop;
using System.Diagnostics.Eventing.Reader;
using System.Windows.Input;
using System.Windows.Media.Media3D;
using System.Windows.Media;
using System.ComponentModel;
using System.Dynamic;
using System.Windows;
using lorlaVik.Controls;
using System.Management;
using Autodesk.AutoCAD.DatabaseServices.Filters;

namespace PrireTia
{
    /// <summary>
    /// Palette set with construction, recognition and settings pages, plus a developer page that is
    /// added only when EDs.isDeveloper is true.
    /// </summary>
    public class PRCPalette : lorlaVik.AutoCad.Controls.lhPaletteSet
    {
        public PRCPalette() : base("🅱 garteRel 🅱 | vallaVan", "sBRT", new Guid("{77CE7F9F-0A70-47A3-9A63-526E47F46272}"))
        {
            Style = PaletteSetStyles.ShowPropertiesMenu | PaletteSetStyles.ShowAutoHideButton | PaletteSetStyles.ShowCloseButton;
            MinimumSize = new System.Drawing.Size(265, 650);
            // Pages are added in this order, so the tabs read A, B, C and then the developer page.
            PaletteSets.Add(AddVisual("[A] - Construction", MyCommands.bdi));
            PaletteSets.Add(AddVisual("[B] - Recognition", MyCommands.prc));
            PaletteSets.Add(AddVisual("[C] - Settings", MyCommands.prcsetting));
            if (EDs.isDeveloper) PaletteSets.Add(AddVisual("[*] - Developer options", MyCommands.dev));

            Autodesk.AutoCAD.ApplicationServices.DocumentCollection dm = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
            if (dm.MdiActiveDocument != null)
            {
                // A null result means the drawing holds no saved settings, so a new BRSave is
                // created and its list initialised before UpdateMasterSave runs.
                MyCommands.MS = BRSaveExtensions.ReadFromDB(Curs.Database);
                if (MyCommands.MS == null)
                {
                    MyCommands.MS = new BRSave();
                    MyCommands.MS.InitList();
                }
                MyCommands.MS.UpdateMasterSave();

                // Removing the handler before adding it keeps a single subscription when this code
                // and the activation handler both run for the same document.
                dm.MdiActiveDocument.ImpliedSelectionChanged -= new EventHandler(Doc_ImpliedSelectionChanged);
                dm.MdiActiveDocument.ImpliedSelectionChanged += new EventHandler(Doc_ImpliedSelectionChanged);
            }

            // Each activation reloads MyCommands.MS from the drawing that has just become active
            // and hooks that document's selection event in the same way.
            dm.DocumentActivated += new Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventHandler(
                (object s, Autodesk.AutoCAD.ApplicationServices.DocumentCollectionEventArgs e) =>
                {
                    Autodesk.AutoCAD.ApplicationServices.DocumentCollection docManager = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
                    if (docManager != null && docManager.MdiActiveDocument != null)
                    {
                        MyCommands.MS = BRSaveExtensions.ReadFromDB(Curs.Database);
                        EDs.Princ("\nDocumentActivated: found at " + docManager.MdiActiveDocument.Name + "\n" + MyCommands.MS.ToXENotFull()?.ToString(), "");
                        if (MyCommands.MS == null)
                        {
                            MyCommands.MS = new BRSave();
                            MyCommands.MS.InitList();
                        }
                        MyCommands.MS.UpdateMasterSave();

                        docManager.MdiActiveDocument.ImpliedSelectionChanged -= new EventHandler(Doc_ImpliedSelectionChanged);
                        docManager.MdiActiveDocument.ImpliedSelectionChanged += new EventHandler(Doc_ImpliedSelectionChanged);
                    }
                });
        }

        /// <summary>
        /// Rebuilds prcq.SelectedSet from the implied selection, refreshes the panel's labels and
        /// controls, and attaches or detaches the edit handlers when the selection moves between
        /// empty and non-empty.
        /// </summary>
        public static void Doc_ImpliedSelectionChanged(object sender, EventArgs e)
        {
            bool isdebug = true;
            if (isdebug) EDs.Princ(MyCommands.prcq.GetType().Namespace + " Doc_ImpliedSelectionChanged Start");

            // Count from the previous event, read before SelectedSet is replaced; it is compared
            // with the new count to detect the empty-to-filled and filled-to-empty transitions.
            int selectionCount = MyCommands.prcq.SelectedSet.Count;

            Document DOC = sender as Document;
            if (DOC == null) return;

            PromptSelectionResult psr = null;
            int total = 0;
            try
            {
                // If SelectImplied throws, the message is logged and psr stays null, which is then
                // handled as an empty selection.
                psr = DOC.Editor.SelectImplied();
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ee)
            {
                EDs.Princ(MyCommands.prcq.GetType().Namespace + " Doc_ImpliedSelectionChanged: ee=" + ee.Message);
            }

            // Cleared before the result is checked, so a failed or cancelled prompt leaves the
            // panel with no objects.
            MyCommands.prcq.SelectedSet = new List<ItemSegment>();
            total = 0;
            if (psr != null && psr.Status == PromptStatus.OK)
            {
                total = psr.Value.Count;
                if (isdebug) EDs.Princ(MyCommands.prcq.GetType().Namespace + " Doc_ImpliedSelectionChanged: total=" + total);
                // Profiles are read only when fewer than Defs.MaxSyncCount objects are picked. A
                // larger pick gives an empty list, so the label shows 0 objects while total still
                // reports the number picked.
                List<ItemSegment> cns = psr.Value.Count < Defs.MaxSyncCount ? psr.Value.IDS().ToList().ReadProfiles() : new List<ItemSegment>();
                if (isdebug) EDs.Princ(MyCommands.prcq.GetType().Namespace + " Doc_ImpliedSelectionChanged: allcns=" + cns.Count);
                // Details are printed only for a single recognised object; developers also see its
                // text and XData in the info boxes.
                if (cns.Count == 1)
                {
                    EDs.Princ(MyCommands.prcq.GetType().Namespace + " Doc_ImpliedSelectionChanged: Found one object: ");

                    EDs.Princ("-----------------");
                    EDs.ClassPrinc(cns.FirstOrDefault(), "");
                    EDs.Princ("-----------------\n");

                    if (EDs.isDeveloper)
                    {
                        MyCommands.prcq.SelectedInfor.Text = cns.FirstOrDefault().PrincNewLines("\n");
                        if (cns.FirstOrDefault().Curve != null) MyCommands.prcq.SelectedXdataInfor.Text = cns.FirstOrDefault().Curve.XData.ToString();
                        if (cns.FirstOrDefault().Mline != null) MyCommands.prcq.SelectedXdataInfor.Text = cns.FirstOrDefault().Mline.XData.ToString();
                    }
                }
                if (cns.Any()) MyCommands.prcq.SelectedSet = cns;
            }

            if (isdebug) EDs.Princ(MyCommands.prcq.GetType().Namespace + " Doc_ImpliedSelectionChanged SelectedSet=" + MyCommands.prcq.SelectedSet.Count);
            MyCommands.prcq.Selection.lbStatus.Content = MyCommands.prcq.SelectedSet.Count.ToString() + " object(s) was selected / Total: " + total;
            // Shortcut label example: 0 objects gives an empty string, 1 gives "1 object", 3 gives
            // "3 objects".
            MyCommands.prcq.grPros.lbShortCut.Content = MyCommands.prcq.SelectedSet.Count == 0 ? "" : MyCommands.prcq.SelectedSet.Count.ToString() + (MyCommands.prcq.SelectedSet.Count > 1 ? " objects" : " object");

            if (MyCommands.prcq.SelectedSet.Count > 0 && MyCommands.prcq.SelectedSet.Count < Defs.MaxSyncCount)
            {
                // LastValues is rebuilt on every fill, so Sync compares edits only against the
                // values shown for the current selection.
                LastValues = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                // Handlers are attached only on the move from an empty selection, so picking again
                // while objects are selected does not add them a second time. Editable combo boxes
                // listen for keys; other combo boxes listen for text changes.
                if (selectionCount == 0)
                {
                    foreach (lorlaVik.Controls.lhPropertyBase gr in MyCommands.prcq.SyncPros.Values)
                    {
                        gr.OldKpath = gr.kpath;
                        gr.kpath = "";
                    }
                    foreach (lorlaVik.Controls.lhPropertyBase gr in MyCommands.prcq.SyncPros.Values)
                    {
                        if (gr is DarkTextBox tb) tb.TB.KeyDown += Tb_KeyDown;
                        else
                        if (gr is DarkCombobox cb)
                        {
                            if (cb.CBList.IsEditable) cb.CBList.KeyDown += Tb_KeyDown;
                            else cb.TB.TextChanged += TB_TextChanged;
                        }
                    }
                }

                MyCommands.prcq.ObjectIds = MyCommands.prcq.SelectedSet.Select(x => x.ObjectId).ToList();

                MyCommands.ShowPRCQuickPaletteSet();
                ItemSegment cn0 = MyCommands.prcq.SelectedSet.FirstOrDefault();
                foreach (lhPropertyBase gr in MyCommands.prcq.SyncPros.Values)
                {
                    // The control name with "Set" and "Sync" removed is the property key, both on
                    // ItemSegment and in LastValues.
                    string pros = gr.Name.Remove(new string[] { "Set", "Sync" });

                    if (!LastValues.ContainsKey(pros)) LastValues.Add(pros, "");
                    var val = cn0.GetProperty(pros);
                    // Z12 properties take their value from Z12() rather than from GetProperty.
                    if (pros.Any("Z12")) val = cn0.Z12();
                    string v = val == null ? "" : val.ToString(8);

                    if (pros.Any("Z12"))
                    {
                        // Values are compared as ToString(8) text, so any segment that differs
                        // from the first at that precision turns the field into *VARIES*.
                        if (MyCommands.prcq.SelectedSet.Any(x => x.Z12() != v)) v = "*VARIES*";
                    }
                    else
                    {
                        if (MyCommands.prcq.SelectedSet.Any(x => (x.GetProperty(pros) ?? "").ToString(8) != v)) v = "*VARIES*";
                    }
                    // Angles are shown in degrees, while Sync converts them back to radians. A
                    // stored value near 1.5708 is displayed as about 90. A varying angle is left
                    // as *VARIES*.
                    if (pros.Any("Angle") && !v.Any("VARIES"))
                    {
                        v = Maths.CDouble(val, 0d).ToDegree().ToString(5);
                    }
                    gr.Value = v;
                    LastValues[pros] = v;
                }

                // Base level edits sync as soon as the text changes, through TB_TextChanged1. This
                // handler is removed once the selection is empty.
                MyCommands.prcq.BaseLevel.TB.TextChanged += TB_TextChanged1;
                // When the base level varies, its list of choices is cleared. Otherwise it is
                // filled from the first segment's BaseLevels.
                MyCommands.prcq.BaseLevel.UpdateValue(MyCommands.prcq.BaseLevel.Value.Any("varies") ? new List<string>() : cn0.BaseLevels);

                // The layer colour comes from the first object only when every segment with a
                // non-empty layer shares its layer. Otherwise the placeholder *VARIES* swatch is
                // shown.
                Entity clone = cn0.ObjectId.Clone() as Entity;
                if (clone != null && !MyCommands.prcq.SelectedSet.Any(x => x.Layer != "" && x.Layer != cn0.Layer)) MyCommands.prcq.Layer.TrySetColor(new lhColor(clone.RealColorIndex(), clone.Layer));
                else MyCommands.prcq.Layer.TrySetColor(new lhColor(lhColor.InitColor.TextIcon, "*VARIES*", "-", 30));
            }
            // The quick palette hides on an empty selection unless the AutoHideQuickBRT registry
            // value is off; it defaults to true.
            if (MyCommands.prcq.SelectedSet.Count == 0 && Regs.Get("MIVELIA\\BR", "AutoHideQuickBRT", true)) MyCommands.HidePRCQuickPaletteSet();
            if (MyCommands.prcq.SelectedSet.Count == 0)
            {
                MyCommands.prcq.BaseLevel.UpdateValue(new List<string>());
                if (EDs.isDeveloper)
                {
                    MyCommands.prcq.SelectedInfor.Text = "";
                    MyCommands.prcq.SelectedXdataInfor.Text = "";
                }
                MyCommands.prcq.BaseLevel.TB.TextChanged -= TB_TextChanged1;
            }

            // Mirrors the attach step: handlers are removed only when a non-empty selection
            // becomes empty, which keeps each one attached once.
            if (selectionCount > 0 && MyCommands.prcq.SelectedSet.Count == 0)
            {
                foreach (lorlaVik.Controls.lhPropertyBase gr in MyCommands.prcq.SyncPros.Values)
                {
                    if (gr is DarkTextBox tb) tb.TB.KeyDown -= Tb_KeyDown;
                    else
                        if (gr is DarkCombobox cb)
                    {
                        if (cb.CBList.IsEditable) cb.CBList.KeyDown -= Tb_KeyDown;
                        else cb.TB.TextChanged -= TB_TextChanged;
                    }
                }
            }
            EDs.Princ(MyCommands.prcq.GetType().Namespace + " Doc_ImpliedSelectionChanged End");
        }

        /// <summary>
        /// Case-insensitive map from property key to the value last shown or last synced; Sync
        /// sends a property only when its control differs from this value.
        /// </summary>
        static Dictionary<string, string> LastValues = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        private static void TB_TextChanged1(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
            EDs.Princ("TB_TextChanged1: " + sender);
            Sync();
        }

        private static void TB_TextChanged(object sender, System.Windows.Controls.TextChangedEventArgs e)
        {
        }

        /// <summary>
        /// Return commits the edited field by calling Sync; other keys only edit the text.
        /// </summary>
        private static void Tb_KeyDown(object sender, System.Windows.Input.KeyEventArgs e)
        {
            if (e.Key == System.Windows.Input.Key.Return)
            {
                Sync();
            }
        }

        /// <summary>
        /// Collects every control whose value is non-empty, not *VARIES* and different from
        /// LastValues, then applies them to all selected objects in one call.
        /// </summary>
        public static void Sync()
        {
            var cols = MyCommands.prcq.SelectedSet.Select(x => x.ObjectId).ToCollection();
            if (cols.Count == 0) return;

            List<object> list2Sync = new List<object>();
            foreach (var pair in MyCommands.prcq.SyncPros)
            {
                lorlaVik.Controls.lhPropertyBase gr = pair.Value;
                // Empty and varying fields are skipped so they never overwrite the objects' own
                // values.
                if (gr != null && gr.Value.Length > 0 && !gr.Value.Any("*VARIES*"))
                {
                    string pros = gr.Name.Remove(new string[] { "Set", "Sync" });
                    if (LastValues.ContainsKey(pros) && gr.Value != LastValues[pros])
                    {
                        EDs.Princ("Sync: gr.Value=" + gr.Value + "/" + LastValues[pros]);
                        // A CheckCombobox contributes two pairs. For key Foo it sends "Foos" with
                        // the Values list, then "Foo" with the current Value.
                        if (gr is lorlaVik.Controls.CheckCombobox ch)
                        {
                            list2Sync.Add(pros + "s");
                            list2Sync.Add(ch.Values);
                            list2Sync.Add(pros);
                            list2Sync.Add(gr.Value);
                        }
                        else
                        {
                            if (pros.Any("Angle"))
                            {
                                list2Sync.Add(pros);
                                // Converts degrees back to the stored radians; 90 becomes about
                                // 1.5707963268.
                                list2Sync.Add(gr.Value.ToDouble().ToRadian().ToString(10));
                            }
                            else
                            {
                                list2Sync.Add(pros);
                                list2Sync.Add(gr.Value);
                            }
                        }
                        // Recording the sent value stops the same edit from being sent again by
                        // the next Return or text change.
                        LastValues[pros] = gr.Value;
                    }
                }
            }
            EDs.Princ("CreateNewType=" + MyCommands.prcq.CreateNewType.Value);
            EDs.Princ("FamilyName=" + MyCommands.prcq.FamilyName.Value);
            EDs.Princ("Sync: list2Sync=" + string.Join(", ", list2Sync));

            // At least one name/value pair must exist; an empty list means nothing changed and no
            // sync call is made.
            if (list2Sync.Count > 1) BRTSync.SyncPipeProperties(cols, list2Sync.ToArray());
        }
    }

    /// <summary>
    /// Single-page palette set that creates a new AddMasterProperties on each construction and
    /// stores it in MyCommands.amp before showing it.
    /// </summary>
    public class AddMasterPalette : lorlaVik.AutoCad.Controls.lhPaletteSet
    {
        public AddMasterPalette() : base("🅱 Master properties 🅱 | vallaVan", "BRAMP", new Guid("{0B70411D-0291-46BF-8ACF-573DC3A03C60}"))
        {
            Style = PaletteSetStyles.ShowCloseButton | PaletteSetStyles.UsePaletteNameAsTitleForSingle | PaletteSetStyles.PauseAutoRollupForChildModalDialog;
            MinimumSize = new System.Drawing.Size(265, 350);
            MyCommands.amp = new AddMasterProperties();
            PaletteSets.Add(AddVisual("Add new Master", MyCommands.amp));
        }
    }
}
