/*
 * Turns a selection of drawing entities into item segments and checks each one against the stored
 * masters. Entities are read inside one transaction and classified by which application's XData
 * they carry. Each segment's levels are then matched to entries in `MyCommands.MS.Masters`, and a
 * missing match flags the item with "Check". `Params.MissingMasters` is rebuilt on every read to
 * hold one placeholder per missing type and level. `BRTCounting` wraps this read so that, when any
 * item is flagged, the user can open the item palette instead of going on with an incomplete
 * count.
 */
using System;
using System.Linq;
using System.Windows;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad;
using lorlaVik;
using jalviRen;
using System.Collections.Generic;
using System.Windows.Media;

namespace PrireTia
{
    internal static class BRTCountExtensions
    {

        /// <summary>
        /// Reads the profiles under an optional user-chosen rotation. If master checking is on and
        /// any item is flagged, the user chooses whether to continue. An empty list tells the
        /// caller to stop counting.
        /// </summary>
        public static List<ItemSegment> BRTCounting(this List<ObjectId> cvids, Editor ed, bool specifym3d = true, bool checkMaster = true)
        {
            // When `specifym3d` is false, no prompt is shown and coordinates are read unrotated.
            var m3d = specifym3d ? GetInputs.RotateByAxis(ed) : Matrix3d.Identity;

            var wdb = HostApplicationServices.WorkingDatabase;
            var ls = cvids.ReadProfiles(m3d);
            EDs.Princ($"BRTCounting: found=" + ls.Count);

            // Check exist Missing Master
            if (checkMaster)
            {
                // Status "Check" is set by `ReadProfiles` only when an item's family is by master
                // and at least one of its base levels has no master.
                if (ls.Any(x => x.Status.Any(new string[] { "Check" })))
                {
                    // Yes opens the palette for review. No falls through and returns the flagged
                    // list as it is. Cancel or closing the box returns an empty list.
                    var rs = lorlaVik.MSG.Show("Có đối tượng không xác định được Master/Family. Bạn có muốn Kiểm tra lại hay không?",
                        "BR Tool 2023 | AutoLISP thật là đơn giản", MessageBoxButton.YesNoCancel, MessageBoxImage.None);
                    if (rs == MessageBoxResult.Yes)
                    {
                        // The palette is fed a second, unrotated read so that it shows drawing
                        // coordinates rather than the rotated ones used for counting.
                        ls = cvids.ReadProfiles(Matrix3d.Identity);
                        MyCommands.ShowPaletteItemView(ls.FirstOrDefault(x => x.Status.Any(new string[] { "Check" })).ItemType, ls);
                        return new List<ItemSegment>();
                    }
                    else if (rs != MessageBoxResult.No) return new List<ItemSegment>();
                }
            }
            // Reached when checking is off, nothing is flagged, or the user answered No.
            return ls;
        }

        public static List<ItemSegment> ReadProfiles(this List<ObjectId> ids) => ids.ReadProfiles(Matrix3d.Identity);

        /// <summary>
        /// Builds one `ItemSegment` per readable entity, then assigns base levels, family, status
        /// and note to each. As a side effect it resets `Params.MissingMasters` and may turn type
        /// buttons red. An empty id list returns at once and leaves `Params.MissingMasters`
        /// untouched.
        /// </summary>
        public static List<ItemSegment> ReadProfiles(this List<ObjectId> ids, Matrix3d m3d)
        {
            if (ids.Count == 0) return new List<ItemSegment>();
            var pls = new List<ItemSegment>();
            // All ids are assumed to belong to the database of the first one.
            Database wdb = ids[0].Database;
            using (var tr = Curs.StartTransaction(wdb))
            {
                foreach (var id in ids)
                {
                    var ent = tr.GetObject(id, OpenMode.ForRead) as Entity;
                    // 27/7: exception when generic model line bound == null
                    if (ent != null && ent.Bounds.HasValue)
                    {
                        // The XData checks run in a fixed order and the first match wins, so an
                        // entity carrying two type tags is read as the earlier type. Each branch
                        // picks the constructor overload through the cast: `Mline` for beams,
                        // `Curve` for columns, foundations and generic models, the plain `Entity`
                        // for floors, walls, openings and doors, and `BlockReference` for story
                        // positions.
                        if (ent.GetXDataForApplication(ItemType.Beam.XName()) != null)
                        {
                            var seg = new ItemSegment(ent as Mline, m3d);
                            pls.Add(seg);
                            continue;
                        }
                        if (ent.GetXDataForApplication(ItemType.Column.XName()) != null)
                        {
                            var seg = new ItemSegment(ent as Curve, m3d);
                            pls.Add(seg);
                            continue;
                        }
                        if (ent.GetXDataForApplication(ItemType.Floor.XName()) != null)
                        {
                            var seg = new ItemSegment(ent, m3d);
                            pls.Add(seg);
                            EDs.Princ($"seg.Holes=" + (seg.Holes?.Count ?? 0));
                            continue;
                        }
                        if (ent.GetXDataForApplication(ItemType.Wall.XName()) != null)
                        {
                            var seg = new ItemSegment(ent, m3d);
                            pls.Add(seg);
                            EDs.Princ($"seg.Holes=" + (seg.Holes?.Count ?? 0));
                            continue;
                        }
                        if (ent.GetXDataForApplication(ItemType.Opening.XName()) != null)
                        {
                            var seg = new ItemSegment(ent, m3d);
                            pls.Add(seg);
                            EDs.Princ($"seg.Holes=" + (seg.Holes?.Count ?? 0));
                            continue;
                        }
                        if (ent.GetXDataForApplication(ItemType.Door.XName()) != null)
                        {
                            var seg = new ItemSegment(ent, m3d);
                            pls.Add(seg);
                            EDs.Princ($"seg.Holes=" + (seg.Holes?.Count ?? 0));
                            continue;
                        }
                        if (ent.GetXDataForApplication(ItemType.Foundation.XName()) != null)
                        {
                            var seg = new ItemSegment(ent as Curve, m3d);
                            pls.Add(seg);
                            continue;
                        }
                        if (ent.GetXDataForApplication(ItemType.GenericModel.XName()) != null)
                        {
                            var seg = new ItemSegment(ent as Curve, m3d);
                            pls.Add(seg);
                            continue;
                        }
                        if (ent.GetXDataForApplication(ItemType.StoryPosition.XName()) != null)
                        {
                            var seg = new ItemSegment(ent as BlockReference, m3d);
                            pls.Add(seg);
                            continue;
                        }
                        // Untagged entities are read as curves and kept only if the segment itself
                        // resolves to a supported item type.
                        var seg1 = new ItemSegment(ent as Curve, m3d);
                        if (ItemBase.SupportItemType.Contains(seg1.ItemType))
                            pls.Add(seg1);
                    }
                }
                // Nothing was opened for write, so the commit only closes the transaction.
                tr.Commit();
            }
            // A fresh dictionary with an empty list per supported type, so missing masters from an
            // earlier read never carry over.
            Params.MissingMasters = ItemBase.SupportItemType.ToDictionary(x => x, x => new List<ItemSegment>());
            var willedit = true;
            // Check exist Missing Master
            foreach (var i in pls)
            {
                // When `BaseLevels` is empty, it is rebuilt from the pipe-joined `BaseLevel`, for
                // example "0.000|3.300" becomes ["0.000", "3.300"]. If both are empty, the item is
                // skipped and keeps its previous status and note.
                if (i.BaseLevels == null || !i.BaseLevels.Any())
                {
                    if (i.BaseLevel == null || i.BaseLevel == "") continue;
                    i.BaseLevels = i.BaseLevel.Split("|").ToList();
                }
                // Fix BaseLevel old version eg: 0.000|3.300m
                if (willedit && i.BaseLevels.Count == 1 
                    && i.BaseLevels.FirstOrDefault() != null
                    && i.BaseLevels.FirstOrDefault().Contains("|")
                    ) i.BaseLevels = i.BaseLevels.FirstOrDefault().Split("|").ToList();
                
                // A blank family defaults to being driven by masters.
                if (i.FamilyName == null || i.FamilyName == "") i.FamilyName = "ByMaster";
                // Status is cleared on each read, so an item is flagged only by this pass.
                i.Status = "";
                if (i.FamilyName.Any(new string[] { "ByMaster" }))
                {
                    i.Note = "";
                    var ms = new List<ItemSegment>();
                    // One lookup per level, so `ms[j]` lines up with `BaseLevels[j]`, and a null
                    // marks the level with no master.
                    foreach (var lv in i.BaseLevels) ms.Add(i.FindMasterIn(MyCommands.MS.Masters, lv));
                    
                    if (ms.Any(x => x == null))
                    {
                        var missingBaselevel = new List<string>();
                        for (var j = 0; j < i.BaseLevels.Count; j++)
                            if (ms[j] == null) missingBaselevel.Add(i.BaseLevels[j]);
                        // With levels ["0.000", "3.300"] and only "3.300" missing, the note reads
                        // "Missing Master: 3.300+" followed by the item name.
                        i.Note = "Missing Master: " + missingBaselevel.Join("|") + "+" + i.Name;
                        i.Status = "Check";
                        if (Params.TTButtons.ContainsKey(i.ItemType))
                        {
                            Params.TTButtons[i.ItemType].BT.Background = Brushes.Red;
                        }
                        // ghi nhận vào Params
                        if (Params.MissingMasters.ContainsKey(i.ItemType))
                        {
                            // Adds one placeholder per missing level, at most one per type and
                            // level across all items. It is a clone narrowed to that single level,
                            // with the family blanked.
                            foreach (var lv in missingBaselevel)
                            {
                                // check exist
                                var find = i.FindMasterIn(Params.MissingMasters[i.ItemType], lv);
                                if (find == null)
                                {
                                    // add
                                    find = i.Clone();
                                    find.BaseLevel = lv;
                                    find.BaseLevels = lv.ConvertToList();
                                    find.FamilyName = "";
                                    Params.MissingMasters[i.ItemType].Add(find);
                                }
                            } 
                        }
                        
                    }
                    else i.Note = "Master full: " + i.BaseLevelList + "+" + i.Name;
                }
                else i.Note = "Applied Family name";
            }
            // Marks every type that collected missing masters, including types whose entries came
            // from any item in this pass.
            foreach (var t in ItemBase.SupportItemType)
            {
                if (Params.MissingMasters[t].Count > 0)
                {
                    if (Params.TTButtons.ContainsKey(t))
                    {
                        Params.TTButtons[t].BT.Background = Brushes.Red;
                    }
                }
            }
            return pls;
        }
    }
}
