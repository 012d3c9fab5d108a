/*
 * Saves a BRSave profile into drawing xrecords, reads it back, and pushes its lists into shared UI
 * controls. SaveToDatabase writes the profile's own XML into one xrecord, then writes Grids,
 * Levels, Masters and Families into their own xrecords. ReadFromDB reads the same keys and
 * rebuilds the lists item by item. UpdateMasterSave and Save both end by recounting through
 * UpdateCounting, which rewrites button captions on the shared MyCommands.bdi. UpdateMasterSave
 * keeps bdi.Freeze set while it loads and refreshes.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using Autodesk.AutoCAD.DatabaseServices;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.BaseObject;
using lorlaVik.Controls;

namespace PrireTia
{
    public static class BRSaveExtensions
    {
        /// <summary>
        /// UpdateMasterSave gives every box in this list the current level names. Nothing in this
        /// class adds to it, so it stays empty unless other code fills it.
        /// </summary>
        public static List<CheckCombobox> LevelsCCBS = new List<CheckCombobox>();
        /// <summary>
        /// The key box receives family names. The text of the paired value box is parsed as an
        /// ItemType, with Column as the default, and that type's category decides which families
        /// are offered.
        /// </summary>
        public static Dictionary<DarkCombobox, DarkCombobox> FamilyNamesDCBS = new Dictionary<DarkCombobox, DarkCombobox>();

        /// <summary>
        /// All four lists must be non-null and at least one must hold an item, so four empty lists
        /// give false.
        /// </summary>
        public static bool HasValue(this BRSave MS) => MS.Families != null && MS.Grids != null && MS.Levels != null && MS.Masters != null && (MS.Masters.Any() || MS.Families.Any() || MS.Grids.Any() || MS.Levels.Any());

        public static void SaveToDatabase(this BRSave prof)
        {
            // The profile itself goes under the bare type name, and each list goes under the type
            // name plus a suffix such as ".Grids". ReadFromDB must use the same keys. Every list
            // is passed straight to Select, so all four must be non-null here.
            eXdata.SetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name, new TypedValue(1000, XmlIOs.ToXENotFull(prof).ToString()));
            eXdata.SetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name + ".Grids", prof.Grids.Select(x => new TypedValue(1000, x.ToString())).ToArray());
            eXdata.SetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name + ".Levels", prof.Levels.Select(x => new TypedValue(1000, x.ToString())).ToArray());
            eXdata.SetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name + ".Masters", prof.Masters.Select(x => new TypedValue(1000, x.ToString())).ToArray());
            eXdata.SetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name + ".Families", prof.Families.Select(x => new TypedValue(1000, x.ToString())).ToArray());
        }

        public static BRSave ReadFromDB(this Autodesk.AutoCAD.DatabaseServices.Database db)
        {
            // A profile that cannot be read gives null before any list is touched. Items from the
            // xrecords are appended after InitList runs.
            BRSave MS = Profile.ReadFromDatabase<BRSave>(db);
            if (MS == null) return null;
            MS.InitList();
            var xr = eXdata.GetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name + ".Grids", null);
            // When an xrecord is missing, its list is left as InitList made it. Only ASCII-string
            // entries are parsed, which is the 1000 code the writer used, and every other entry is
            // skipped.
            if (xr != null)
                foreach (var xttv in xr.AsArray())
                    if (xttv.TypeCode == (int)DxfCode.ExtendedDataAsciiString)
                    {
                        var val1 = new NamedLine();
                        XmlIOs.ReadXML(val1, xttv.Value as string);
                        MS.Grids.Add(val1);
                    }

            xr = eXdata.GetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name + ".Levels", null);
            if (xr != null)
                foreach (var xttv in xr.AsArray())
                    if (xttv.TypeCode == (int)DxfCode.ExtendedDataAsciiString)
                    {
                        // Levels are stored as NamedLine, the same type as grids.
                        var val1 = new NamedLine();
                        XmlIOs.ReadXML(val1, xttv.Value as string);
                        MS.Levels.Add(val1);
                    }

            xr = eXdata.GetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name + ".Masters", null);
            if (xr != null)
                foreach (var xttv in xr.AsArray())
                    if (xttv.TypeCode == (int)DxfCode.ExtendedDataAsciiString)
                    {
                        // Masters are parsed as ItemSegment, the type the Count filters in
                        // UpdateCounting read ItemType from.
                        var val1 = new ItemSegment();
                        XmlIOs.ReadXML(val1, xttv.Value as string);
                        MS.Masters.Add(val1);
                    }

            xr = eXdata.GetXrecord(Profile.XName(typeof(BRSave)), typeof(BRSave).Name + ".Families", null);
            if (xr != null)
                foreach (var xttv in xr.AsArray())
                    if (xttv.TypeCode == (int)DxfCode.ExtendedDataAsciiString)
                    {
                        // Each entry is the XML that FamilySymbolItem.ToString produced when it
                        // was saved.
                        var val1 = new FamilySymbolItem();
                        XmlIOs.ReadXML(val1, xttv.Value as string);
                        MS.Families.Add(val1);
                    }

            return MS;
        }

        public static void UpdateMasterSave(this BRSave MS)
        {
            EDs.Princ("\nUpdateMasterSave: MS=" + XmlIOs.ToXENotFull(MS), "");

            // Freeze stays true through loading, the palette update and recounting, and it is
            // cleared only as the last step.
            MyCommands.bdi.Freeze = true;
            GetInputs.LoadPipeAndLine(MyCommands.bdi);

            Palettes.UpdateUI(MS, MyCommands.bdi, "");

            MS.InitList();

            if (MS.Levels.Any())
            {
                // Negating the elevation sorts the levels highest first, so elevations 0, 6 and 3
                // become 6, 3, 0. Every level box then gets the names in that order with nothing
                // selected.
                MS.Levels = MS.Levels.OrderBy(x => -x.Elevation).ToList();
                foreach (var kpd in LevelsCCBS)
                {
                    kpd.CBList.ItemsSource = MS.Levels.Select(x => new SelectableObject<string>(x.Name, false));
                    kpd.UpdateValue(null, false);
                }
            }

            if (MS.Families.Any())
            {
                foreach (var v in FamilyNamesDCBS)
                {
                    // Only families whose CategoryName matches the category of the paired box's
                    // type are listed by family name.
                    v.Key.CBList.ItemsSource = MS.Families.Where(x => x.CategoryName == v.Value.Value.ToEnum(ItemType.Column).CategoryName()).Select(x => x.FamilyName);
                }
            }

            MS.UpdateCounting();
            MyCommands.bdi.Freeze = false;
        }
        public static void UpdateCounting(this BRSave br)
        {
            br.InitList();
            // The " (0)" format appends the count in parentheses, so 3 grids add " (3)" to the
            // label. A count of zero leaves the plain label.
            MyCommands.bdi.GetGrids.BT.Content = "Quản lý" + (br.Grids.Count > 0 ? br.Grids.Count.ToString(" (0)") : "");
            MyCommands.bdi.GetLevels.BT.Content = "Quản lý" + (br.Levels.Count > 0 ? br.Levels.Count.ToString(" (0)") : "");


            MyCommands.bdi.TTFamily.BT.Content = "Quản lý" + (br.Families.Count > 0 ? br.Families.Count.ToString(" (0)") : "");
            // Masters are counted separately for each ItemType, and each count is computed twice,
            // once for the test and once for the text.
            MyCommands.bdi.TTCot.BT.Content = "Quản lý" + (br.Masters.Count(x => x.ItemType == ItemType.Column) > 0 ? br.Masters.Count(x => x.ItemType == ItemType.Column).ToString(" (0)") : "");
            MyCommands.bdi.TTDam.BT.Content = "Quản lý" + (br.Masters.Count(x => x.ItemType == ItemType.Beam) > 0 ? br.Masters.Count(x => x.ItemType == ItemType.Beam).ToString(" (0)") : "");
            MyCommands.bdi.TTSan.BT.Content = "Quản lý" + (br.Masters.Count(x => x.ItemType == ItemType.Floor) > 0 ? br.Masters.Count(x => x.ItemType == ItemType.Floor).ToString(" (0)") : "");
            MyCommands.bdi.TTMong.BT.Content = "Quản lý" + (br.Masters.Count(x => x.ItemType == ItemType.Foundation) > 0 ? br.Masters.Count(x => x.ItemType == ItemType.Foundation).ToString(" (0)") : "");
            MyCommands.bdi.TTModel.BT.Content = "Quản lý" + (br.Masters.Count(x => x.ItemType == ItemType.GenericModel) > 0 ? br.Masters.Count(x => x.ItemType == ItemType.GenericModel).ToString(" (0)") : "");
        }

        public static void Save(this BRSave br)
        {
            EDs.Princ("\nMaster.Save: ReadUI", "");
            SaveToDatabase(br);
            br.UpdateCounting();
            
            // The family list is rebuilt from MyCommands.MS, not from br, and it is filtered by
            // the type typed into the prcq ItemType box.
            if (MyCommands.MS.Families != null&&MyCommands.MS.Families.Any())
            {
                var type = MyCommands.prcq.ItemType.TB.Text.ToEnum(ItemType.Unknown);
                var ns = MyCommands.MS.Families.Where(x => x.CategoryName == type.CategoryName()).Select(x=>x.FamilyName).ToList();
                // "ByMaster" is always the first choice, ahead of the matching family names.
                ns.Insert(0, "ByMaster");
                MyCommands.prcq.FamilyName.CBList.ItemsSource = ns;
                MyCommands.prc.UpdateOFamily();
            }

            if (EDs.isDeveloper)
            {
                EDs.Princ("Master.Save: Done", "");

                // In developer mode the profile is read back from the current database and
                // printed, as a round-trip check of what was just written.
                var t = ReadFromDB(Curs.Database);
                EDs.ClassPrinc(t, "", false);

                EDs.Princ("Master.Save: Finished", "");
            }
        }
    }
}
