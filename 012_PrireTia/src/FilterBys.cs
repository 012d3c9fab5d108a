/*
 * Selects entities in the drawing whose item type, dimension, Z12 value or name matches a filter
 * chosen by FilterBy. GetFilterBy first reads an ItemSegment from MyCommands.prcq and only prints
 * it when its ItemType is not in ItemBase.SupportItemType. Otherwise it builds a list of allowed
 * values and scans every curve, hatch, circle or region carrying XData of a supported application
 * name, wrapping each in an ItemSegment inside one transaction. The matches are passed to
 * SetImpiled and the screen is regenerated. GetFilterBy_Old instead compares against the single
 * value read from prcq, and narrows the search to a window around the first selected item.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using jalviRen;
using System.Collections.Generic;
using System.Linq;

namespace PrireTia
{

    public static class FilterBys
    {

        public static void GetFilterBy(this FilterBy fb)
        {
            // The element type of oFilter depends on fb: List<ItemType> for Type and List<string>
            // for the other cases. The casts in the second switch must match what is stored here.
            // If fb is none of the four cases, oFilter stays null, and the second switch adds
            // nothing.
            object oFilter = null;

            EDs.Princ("\n\nGetFilterBy: " + fb.ToString());


            // Bs only acts as a gate in this method: the filter values come from prcq below, not
            // from Bs.
            ItemSegment Bs = DrawItemSegment.ReadItemSegment(MyCommands.prcq, ItemType.Unknown);

            if (!ItemBase.SupportItemType.Contains(Bs.ItemType))
            {
                EDs.Princ("p0: " + Bs.ItemType.ToString() + "\n" + Bs);
            }
            else
            {
                Editor ed = Curs.Editor;

                switch (fb)
                {
                    case FilterBy.Type:
                        // With a non-empty SelectedSet, the list holds its distinct types; for
                        // example, items of types A, A and B give [A, B]. A null or empty set
                        // falls back to prcq.ItemType.Value, passed through ToEnum with
                        // ItemType.Unknown and wrapped as a list.
                        oFilter = MyCommands.prcq.SelectedSet != null && MyCommands.prcq.SelectedSet.Any()
                            ? MyCommands.prcq.SelectedSet.Select(x => x.ItemType).Distinct().ToList()
                            : MyCommands.prcq.ItemType.Value.ToEnum(ItemType.Unknown).ConvertToList();
                        break;
                    case FilterBy.Size:
                        // Only the selected-set branch drops null and empty dimensions; the
                        // fallback wraps prcq.Dimension.Value as it is.
                        oFilter = MyCommands.prcq.SelectedSet != null && MyCommands.prcq.SelectedSet.Any()
                            ? MyCommands.prcq.SelectedSet.Select(x => x.Dimension).Distinct().Where(x => x != null && x != string.Empty).ToList()
                            : MyCommands.prcq.Dimension.Value.ConvertToList();
                        break;
                    case FilterBy.Elev:
                        oFilter = MyCommands.prcq.SelectedSet != null && MyCommands.prcq.SelectedSet.Any()
                            ? MyCommands.prcq.SelectedSet.Select(x => x.Z12()).Distinct().Where(x => x != null && x != string.Empty).ToList()
                            : MyCommands.prcq.Z12.Value.ConvertToList();
                        break;
                    case FilterBy.Name:
                        oFilter = MyCommands.prcq.SelectedSet != null && MyCommands.prcq.SelectedSet.Any()
                            ? MyCommands.prcq.SelectedSet.Select(x => x.Name).Distinct().Where(x => x != null && x != string.Empty).ToList()
                            : MyCommands.prcq.cName.Value.ConvertToList();
                        break;
                }

                // The -3 and 1001 codes filter on XData registered under one of the joined
                // SupportXname names, so untagged entities are never scanned.
                List<ObjectId> os = Selects.SelectAll(ed, 0, "*LINE,HATCH,CIRCLE,REGION", -3, 1001, ItemBase.SupportXname.Join(","));

                if (os.Count == 0)
                {
                    MSG.Show("Không tìm được đối tượng trong bản vẽ hiện hành!");
                    return;
                }
                List<ObjectId> osy = new List<ObjectId>();

                using (Transaction t = Curs.Start())
                {
                    foreach (ObjectId o in os)
                    {
                        // Objects that are not entities are skipped without being counted.
                        if (!(t.GetObject(o, OpenMode.ForRead) is Entity ety)) continue;

                        ItemSegment a = new ItemSegment(ety);

                        switch (fb)
                        {
                            case FilterBy.Type:
                                if (((List<ItemType>)oFilter).Contains(a.ItemType))
                                    osy.Add(o);
                                break;
                            case FilterBy.Size:
                                if (((List<string>)oFilter).Contains(a.Dimension))
                                    osy.Add(o);
                                break;
                            case FilterBy.Elev:
                                if (((List<string>)oFilter).Contains(a.Z12()))
                                    osy.Add(o);
                                break;
                            case FilterBy.Name:
                                // Entities with no name are excluded before the lookup.
                                // List<string>.Contains compares exactly, so names differing only
                                // in case do not match.
                                if (a.Name != null && a.Name != string.Empty && ((List<string>)oFilter).Contains(a.Name))
                                    osy.Add(o);
                                break;
                        }
                    }
                    t.Commit();
                }

                // SetImpiled and the regen run only when at least one entity matched; the count is
                // printed in either case.
                if (osy.Count > 0)
                {
                    osy.SetImpiled(false);
                    ed.Regen();
                }

                EDs.Princ($"Found: {osy.Count} object(s) has same " + fb.ToString());
            }
        }

        /// <summary>
        /// Matches against the values of Bs rather than a list, and limits the search area to a
        /// region built around the selection.
        /// </summary>
        private static void GetFilterBy_Old(this FilterBy fb)
        {
            List<string> filters = new List<string>();

            EDs.Princ("\n\nGetFilterBy: ");


            ItemSegment Bs = DrawItemSegment.ReadItemSegment(MyCommands.prcq, ItemType.Unknown);

            if (!ItemBase.SupportItemType.Contains(Bs.ItemType))
            {
                EDs.Princ("p0: " + Bs.ItemType.ToString() + "\n" + Bs);
                return;
            }

            Extents3d e3d = new Extents3d();
            Editor ed = Curs.Editor;


            if (MyCommands.prcq.SelectedSet != null && MyCommands.prcq.SelectedSet.Any())
            {
                ItemSegment kt = MyCommands.prcq.SelectedSet.FirstOrDefault();


                // Default window: a 500000 by 500000 square from the origin, replaced below by the
                // extent of MS.Grids when there are more than one grid and their extent passes
                // HasWidthHeight(1000).
                e3d = new Extents3d(Point3d.Origin, new Point3d(500000, 500000, 0));

                if (MyCommands.MS != null
                    && MyCommands.MS.Grids != null
                    && MyCommands.MS.Grids.Count > 1)
                {
                    Extents3d e3d2 = new Extents3d();
                    foreach (NamedLine item in MyCommands.MS.Grids)
                    {
                        e3d2.AddPoint(item.Start);
                        e3d2.AddPoint(item.End);
                    }
                    if (e3d2.HasWidthHeight(1000)) e3d = e3d2;
                }

                // The window is moved so its centre lies on the centre of the first selected
                // item's extent, then scaled 1.5 about that centre; for example, the default
                // square becomes 750000 wide before GetOffset enlarges it by its larger side.
                e3d.TransformBy(Matrix3d.Displacement(e3d.MiddleCenter().GetVectorTo(kt.ObjectId.GetExtent().MiddleCenter())));
                e3d.TransformBy(Matrix3d.Scaling(1.5, e3d.MiddleCenter()));

                e3d = e3d.GetOffset(Maths.Max(e3d.Width(), e3d.Height()));

                EDs.Princ("GetFilterBy: e3d=" + e3d.ToString());
                if (EDs.isDeveloper) e3d.Markup();
            }

            // Name filtering always searches the whole drawing. Without a selection, e3d stays
            // empty, fails HasWidthHeight(10) and also falls back to SelectAll; otherwise a
            // crossing window over e3d is used.
            List<ObjectId> os = fb == FilterBy.Name || !e3d.HasWidthHeight(10)
                ? Selects.SelectAll(ed, 0, "*LINE,HATCH,CIRCLE,REGION", -3, 1001, ItemBase.SupportXname.Join(","))
                : Selects.SelectCrossingPolygon(ed, e3d.MinPoint, e3d.MaxPoint, 0, "*LINE,HATCH,CIRCLE,REGION", -3, 1001, ItemBase.SupportXname.Join(","));

            if (os.Count == 0)
            {
                // The message depends only on the window size: over 1000 in both directions
                // reports a region miss.
                EDs.WriteLine(e3d.Width() > 1000 && e3d.Height() > 1000
                    ? "Not found matches in region"
                    : "Not found same name");
                return;
            }

            List<ObjectId> osy = new List<ObjectId>();

            using (Transaction t = Curs.Start())
            {
                foreach (ObjectId o in os)
                {
                    if (!(t.GetObject(o, OpenMode.ForRead) is Entity ety)) continue;

                    ItemSegment a = new ItemSegment(ety);

                    switch (fb)
                    {
                        case FilterBy.Type:
                            if (a.ItemType == Bs.ItemType) osy.Add(o);
                            break;
                        case FilterBy.Size:
                            if (a.Dimension == Bs.Dimension) osy.Add(o);
                            break;
                        case FilterBy.Elev:
                            if (a.Z12() == Bs.Z12()) osy.Add(o);
                            break;
                        case FilterBy.Name:
                            // Unlike the other cases, names are compared with Eq, and both names
                            // must be set.
                            if (a.Name != null && a.Name != string.Empty && Bs.Name != null && a.Name.Eq(Bs.Name)) osy.Add(o);
                            break;
                    }
                }
                t.Commit();
            }

            if (osy.Count > 0)
            {
                osy.SetImpiled(false);
                ed.Regen();
            }

            EDs.Princ($"Found: {osy.Count} object(s) has same " + fb.ToString());
        }
    }
}
