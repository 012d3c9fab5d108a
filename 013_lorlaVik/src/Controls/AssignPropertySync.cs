/*
 * Drives a property grid that mirrors the block references in the AutoCAD implied (pickfirst)
 * selection and writes edits back to all of them. AssignBlockSync stores the target panel and
 * hooks ImpliedSelectionChanged on the active document and on each document activated later. On
 * every selection change the handler rebuilds the rows through ReMapping, with one row per
 * attribute or editable dynamic property that every selected block shares, and records the shown
 * values in LastValues. An edited row calls Sync, which compares the text with LastValues and
 * pushes the new value to each selected block through SyncPipeProperties. All of this runs on
 * shared static state, so AssignBlockSync must run before any selection event arrives.
 */
using System;
using Autodesk.AutoCAD.DatabaseServices;
using System.Windows;
using System.Windows.Controls;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices.Core;
using System.Windows.Input;
using lorlaVik.AutoCad;
using lorlaVik.Controls;

namespace lorlaVik.Controls
{
    public static class AssignPropertySync
    {
        /// <summary>
        /// Panel whose GR grid is cleared and refilled on each selection; it stays null until
        /// AssignBlockSync runs, and the handlers dereference it.
        /// </summary>
        public static GroupProperties grPros = null;
        /// <summary>
        /// Rows of the current selection; a key that repeats gets a new one from Maths.Increase so
        /// the Add calls never collide.
        /// </summary>
        public static Dictionary<string, lhPropertyBase> SyncPros = new Dictionary<string, lhPropertyBase>();
        public static List<BlockProperties> BPS = new List<BlockProperties>();
        public static TextBoxWithGetDist BlockName = new TextBoxWithGetDist();
        /// <summary>
        /// Only the ids that ReMapping confirmed as block references; Sync writes to exactly these.
        /// </summary>
        private static List<ObjectId> SelectedSet = new List<ObjectId>();
        /// <summary>
        /// Last applied value per normalised row name, case-insensitive; Sync writes nothing when
        /// the text still equals this value.
        /// </summary>
        private static Dictionary<string, string> LastValues = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>
        /// At or above this count, rows are still built but LastValues stays empty, so Sync finds
        /// no key and edits are not written.
        /// </summary>
        public static int MaxSyncCount { get; set; }

        public static void AssignBlockSync(this GroupProperties gr)
        {
            grPros = gr;
            AssignWhenLoaded(100);
        }

        private static void AssignWhenLoaded(int _MaxSyncCount = 100)
        {
            MaxSyncCount = _MaxSyncCount;
            var docs = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
            if (docs.MdiActiveDocument != null)
            {
                // Removing first means repeated calls leave one subscription; removing a handler
                // that was never attached does nothing.
                docs.MdiActiveDocument.ImpliedSelectionChanged -= new System.EventHandler(Doc_ImpliedSelectionChanged);
                docs.MdiActiveDocument.ImpliedSelectionChanged += new System.EventHandler(Doc_ImpliedSelectionChanged);

            }

            // The newly activated document gets the same remove-then-add subscription, so
            // selection tracking follows document switches.
            docs.DocumentActivated += (s, e) =>
            {
                var d = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager;
                if (d != null && d.MdiActiveDocument != null)
                {
                    docs.MdiActiveDocument.ImpliedSelectionChanged -= new System.EventHandler(Doc_ImpliedSelectionChanged);
                    docs.MdiActiveDocument.ImpliedSelectionChanged += new System.EventHandler(Doc_ImpliedSelectionChanged);
                }
            };
        }

        private static void Clear()
        {
            grPros.GR.Children.Clear();
            grPros.GR.RowDefinitions.Clear();
            SyncPros.Clear();
            LastValues.Clear();
        }

        /// <summary>
        /// Opens each id read-only, keeps block references, and returns only those ids. An empty
        /// input returns an empty list and leaves the grid as it was. Otherwise the grid is rebuilt
        /// from the first block, with shared values compared across all blocks.
        /// </summary>
        private static List<ObjectId> ReMapping(this List<ObjectId> ids)
        {
            var res = new List<ObjectId>();

            if (ids.Count > 0)
            {
                Clear();
                var db = HostApplicationServices.WorkingDatabase;
                BPS = new List<BlockProperties>();
                using (var tr = db.TransactionManager.StartTransaction())
                {

                    foreach (var id in ids)
                    {
                        if (!(tr.GetObject(id, OpenMode.ForRead) is BlockReference bref)) continue;
                        BlockProperties bp = new BlockProperties(tr, bref);
                        BPS.Add(bp);
                        res.Add(id);
                    }

                    if (BPS.Any())
                    {
                        var res0 = BPS.FirstOrDefault();
                        // Example: blocks named DOOR, DOOR, WINDOW differ from the first one, so
                        // the Block Name row shows *VARIES*.
                        BlockName = Palettes.AddProperty<TextBoxWithGetDist>(grPros, "", "_BlockName", BPS.Count(x => x.BlockName != res0.BlockName) > 0 ? "*VARIES*" : res0.BlockName, "Block Name", "", true, true);
                        foreach (KeyValuePair<string, string> kv in res0.NameAndValue)
                        {
                            string nm = kv.Key;

                            while (SyncPros.ContainsKey(nm))
                                nm = Maths.Increase(nm, 1);

                            // A row appears only when every selected block has this key; a tag
                            // present in two of three blocks gets no row.
                            if (!BPS.Any(x => !x.NameAndValue.ContainsKey(kv.Key)))
                            {
                                // Any block whose value differs from the first block's turns the
                                // row into *VARIES*. The 🄰 mark is what Sync later looks for to
                                // choose attribute writing.
                                var tc = Palettes.AddProperty<TextBoxWithGetDist>(grPros, "", kv.Key, BPS.Any(x => x.NameAndValue[kv.Key] != res0.NameAndValue[kv.Key]) ? "*VARIES*" : kv.Value, res0.NameAndPrompt[kv.Key], "🄰 - Attribute", false, true);
                                SyncPros.Add(nm, tc);
                            }
                        }

                        foreach (KeyValuePair<string, string> kv in res0.EditableDynamicPros)
                        {
                            string nm = kv.Key;

                            while (SyncPros.ContainsKey(nm))
                                nm = Maths.Increase(nm, 1);

                            // Same rule for dynamic properties; these rows carry the 🄿 mark, which
                            // Sync treats as a property write.
                            if (!BPS.Any(x => !x.EditableDynamicPros.ContainsKey(kv.Key)))
                            {
                                var tc = Palettes.AddProperty<TextBoxWithGetDist>(grPros, "", kv.Key, BPS.Any(x => x.EditableDynamicPros[kv.Key] != res0.EditableDynamicPros[kv.Key]) ? "*VARIES*" : kv.Value, kv.Key, "🄿 - Property", false, true);
                                SyncPros.Add(nm, tc);
                            }
                        }
                    }

                    tr.Commit();
                }
            }

            return res;
        }

        private static void Doc_ImpliedSelectionChanged(object sender, System.EventArgs e)
        {
            EDs.Princ("BlockProsAndAtts Doc_ImpliedSelectionChanged Start", "");
            // Size of the previous selection, used below to detect a change from some blocks to
            // none.
            var count0 = SelectedSet.Count;
            var doc = sender as Autodesk.AutoCAD.ApplicationServices.Document;
            if (doc == null)
            {
                EDs.Princ("doc=null", "");
                return;
            }

            Autodesk.AutoCAD.EditorInput.PromptSelectionResult res = null;
            try
            {
                // SelectImplied can throw; res then stays null and the case is handled like an
                // empty selection.
                res = doc.Editor.SelectImplied();
            }
            catch (Autodesk.AutoCAD.Runtime.Exception ee)
            {
                EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" + ee.Message);
            }

            SelectedSet = new List<ObjectId>();

            if (res != null && res.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            {
                var selectedSet0 = res.Value.IDS().ToList();
                // Objects that are not block references are dropped, so SelectedSet can be smaller
                // than what the user picked.
                SelectedSet = selectedSet0.ReMapping();
            }
            else Clear();

            int cols = 0;
            if (res != null && res.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK && res.Value != null) cols = res.Value.Count;

            // Example: three blocks show "3 objects", one shows "1 object", none shows an empty
            // label.
            grPros.lbShortCut.Content = SelectedSet.Count == 0 ? "" : SelectedSet.Count.ToString() + (SelectedSet.Count > 1 ? " objects" : " object");

            if (SelectedSet.Count > 0 && SelectedSet.Count < MaxSyncCount)
            {
                LastValues = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                // Every non-empty selection rebuilds the rows, so handlers are attached to the new
                // rows each time and each row is subscribed once.
                if (SyncPros.Count > 0)
                {
                    foreach (var pros in SyncPros.Values)
                    {
                        // OldKpath keeps the registry path so it can be restored once the
                        // selection becomes empty.
                        pros.OldKpath = pros.kpath;
                        pros.kpath = "";
                    }

                    foreach (var pros in SyncPros.Values)
                    {
                        // TextBoxWithGetDist rows sync only when Enter is pressed; other rows sync
                        // on every text change.
                        if (pros is TextBoxWithGetDist tca) tca.TB.KeyDown += Tb_KeyDown;
                        else pros.TB.TextChanged += TB_TextChanged;
                    }
                }

                foreach (var pros in SyncPros.Values)
                {
                    // Same Remove("Set", "Sync") normalisation that Sync uses, so both sides look
                    // up the same key.
                    var key = pros.Name.Remove("Set", "Sync");
                    if (!LastValues.ContainsKey(key))
                        LastValues.Add(key, "");

                    LastValues[key] = pros.Value;
                }
            }

            EDs.Princ("Set SyncPros: " + SyncPros.Count.ToString() + " object(s) count0=" + count0.ToString() + " SelectedSet=" + SelectedSet.Count.ToString());

            // Runs only when the previous selection held blocks and the new one holds none,
            // restoring stored values and detaching the row handlers.
            if (count0 > 0 && SelectedSet.Count == 0)
            {
                foreach (var pros in SyncPros.Values)
                {
                    pros.Value = Regs.Get<string>(pros.OldKpath, pros.Name, "", RegTFType.YesNo);
                    pros.kpath = pros.OldKpath;
                }

                foreach (var pros in SyncPros.Values)
                {
                    if (pros is TextBoxWithGetDist tca) tca.TB.KeyDown -= Tb_KeyDown;
                    else pros.TB.TextChanged -= TB_TextChanged;
                }
            }
            EDs.Princ("BlockProsAndAtts Doc_ImpliedSelectionChanged End", "");

        }

        private static void TB_TextChanged(object sender, TextChangedEventArgs e)
        {
            Sync(sender);
        }

        private static void Tb_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Return)
            {
                EDs.Princ("e.Key=" + e.Key.ToString());
                Sync(sender);
            }
        }

        /// <summary>
        /// Walks up from the sender to its lhPropertyBase row. Empty text or text containing
        /// *VARIES* is ignored. Example: LastValues["WIDTH"] is "10" and the user enters "12", so
        /// the value is written to all blocks and LastValues becomes "12"; entering "12" again
        /// writes nothing.
        /// </summary>
        public static void Sync(object sender)
        {
            if (sender is DependencyObject dp)
            {
                var tb = dp.GetParent<lhPropertyBase>();
                if (tb != null && tb.Value.Length > 0 && !tb.Value.Any("*VARIES*"))
                {
                    var key = tb.Name.Remove("Set", "Sync");
                    if (LastValues.ContainsKey(key) && tb.Value != LastValues[key])
                    {
                        if (SelectedSet.Count > 0)
                        {
                            EDs.Princ("pros=" + key + "/ Value=" + tb.Value + " tooltip=" + tb.ToolTip);
                            // When the row has no lhProperty parent, the value is treated as an
                            // attribute.
                            var isAtt = "🄰";
                            var tbpt = tb.GetParent<lhProperty>();
                            if (tbpt != null)
                            {
                                isAtt = tbpt.LbTitle.ToolTip.ToString();
                                EDs.Princ("ToolTip=" + isAtt);
                            }
                            SyncPipeProperties(SelectedSet, isAtt.Any("🄰"), tb.Value, key);
                            LastValues[key] = tb.Value;
                        }

                        else EDs.Princ("cols=" + SelectedSet.Count.ToString());
                    }
                }
            }

            else EDs.Princ("TB=null");
        }

        /// <summary>
        /// The document lock is needed because the write starts from a palette event rather than
        /// from a command. An empty id list returns before locking.
        /// </summary>
        public static void SyncPipeProperties(List<ObjectId> ids, bool isAtt, string str, string pros)
        {
            if (ids.Count == 0) return;
            var doc = EDs.DOC();
            using (doc.LockDocument())
            {
                EDs.Princ("try to set " + pros + "=" + str);
                var db = HostApplicationServices.WorkingDatabase;
                using (var tr = db.TransactionManager.StartTransaction())
                {
                    var ms = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;

                    foreach (var id in ids)
                    {
                        // The fourth argument forces the open on locked layers, so blocks on
                        // locked layers are edited as well; ids that are not block references are
                        // skipped.
                        if (!(tr.GetObject(id, OpenMode.ForWrite, false, true) is BlockReference bref)) continue;

                        BlockProperties bp = new BlockProperties(tr, bref);

                        EDs.Princ("bp.NameAndValue.ContainsKey=" + bp.NameAndValue.ContainsKey(pros) + " /bp.EditableDynamicPros.ContainsKey(pros)=" + bp.EditableDynamicPros.ContainsKey(pros));

                        // Diagnostics only; the write below is attempted whether or not the key
                        // exists on this block.
                        if (!bp.NameAndValue.ContainsKey(pros)) EDs.Princ(" false1 : " + pros + "/" + string.Join(",", bp.NameAndValue.Keys));
                        if (!bp.EditableDynamicPros.ContainsKey(pros)) EDs.Princ(" false2 : " + pros + "/" + string.Join(",", bp.EditableDynamicPros.Keys));
                        if (isAtt)
                        {
                            bref.SetAttribute(pros, str);
                        }
                        else
                        {
                            bref.SetPros(pros, str);
                        }
                    }
                    // If anything throws before this line, disposing the transaction discards all
                    // changes, so the blocks are never left partly edited.
                    tr.Commit();
                }
            }
        }
    }
}
