/*
 * Builds a quantity table for 3D solids tagged with xdata, and cuts overlapping solids against
 * each other. ReadItemCounts is the reader both paths use. It keeps only Solid3d objects that
 * carry xdata for ItemBase.MyAppName and may rebuild a record from an entity referenced in that
 * xdata. It then fills Length, Width, Height and Thinkess from extents according to ItemType.
 * ExportSolidQuanities sorts those records and flattens them into string rows grouped by type,
 * size and length for a table. TrimSolidsBySolids reads the same records for write and subtracts
 * nearby solids of listed types from walls and columns, all inside one transaction.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Windows;
using System.Xml.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Windows;

using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.Controls;
using jalviRen.Extensions;

namespace PrireTia
{
    public static class S3DMans
    {
        /// <summary>
        /// Records are read inside a transaction that is committed before grouping starts, so
        /// everything after the using block works only on the in-memory ItemCount list.
        /// </summary>
        public static void ExportSolidQuanities(this List<ObjectId> ids)
        {
            lorlaVik.AutoCad.EDs.Princ($"\n\nExportSolidQuanities: ");

            var db = lorlaVik.AutoCad.Curs.Database;
            var objs = new List<ItemCount>();

            using (var tr = lorlaVik.AutoCad.Curs.StartTransaction(db))
            {
                objs = ids.ReadItemCounts(tr);
                tr.Commit();
            }

            // GroupBy keeps first-appearance order, so the size and length groups built below come
            // out in the order of this sort.
            objs = objs
                .OrderBy(x => x.ItemType)
                .ThenBy(x => x.Name)
                .ThenBy(x => x.Length)
                .ThenBy(x => x.Width)
                .ThenBy(x => x.Height)
                .ToList();

            // Each inner list is one table row: type headers and detail rows have seven cells,
            // while size sub-headers have only three.
            var strs = new List<List<string>>();
            // odrs is the running number for type header rows. It is incremented after every
            // supported type, even one with no items, so numbering follows SupportItemType order.
            var odrs = 1;
            // Every type in SupportItemType gets a header row, with count "0" when no item has it.
            // Items whose type is not in that list never appear in the table.
            foreach (var t in ItemBase.SupportItemType)
            {
                var fs = objs.Where(x => x.ItemType == t).ToList();

                strs.Add(new List<string>()
                {
                    lorlaVik.Maths.ToRoman(odrs),
                    t.ToString()
                    + " (" + t.CategoryName() + ")",
                    "",
                    "",
                    "",
                    "",
                    fs.Count.ToString()
                });

                // Beams and columns are grouped by their Dimension string. The sub-header shows
                // the summed length scaled by 0.001, so lengths of 2500 and 3500 give 6000 × 0.001
                // = "6.00m".
                if (t == ItemType.Beam || t == ItemType.Column)
                {
                    var odrs1 = 1;
                    foreach(var g in fs.GroupBy(x => x.Dimension))
                    {
                        var ot = 1;
                        strs.Add(new List<string>()
                        {
                            lorlaVik.Maths.ToABC(odrs1++, true),
                            "BxH=" + g.Key + "mm",
                            (0.001 * g.Sum(x=>x.Length)).ToString("0.00m")
                        });

                        // Within one size, items are grouped by length formatted with no decimals,
                        // so 2999.6 and 3000.4 both fall under the key "3000".
                        foreach (var gi in g.GroupBy(x => x.Length.ToString("0")))
                        {
                            // Groups are never empty, so FirstOrDefault always returns an item.
                            // The printed length, width and height are those of that first item.
                            strs.Add(new List<string>()
                            {
                                (ot++).ToString(),
                                gi.GroupNames(),
                                g.Key + "x" + gi.Key,
                                gi.FirstOrDefault(). Length.ToString("0"),
                                gi.FirstOrDefault().Width.ToString("0"),
                                gi.FirstOrDefault().Height.ToString("0"),
                                gi.Count().ToString()
                            });
                        }
                    }
                }
                else if (t == ItemType.Wall || t == ItemType.Floor)
                {
                    // Walls and floors are grouped by Thinkess after Round(1). Their sub-header
                    // shows the item count rather than a total length.
                    var odrs1 = 1;
                    foreach (var g in fs.GroupBy(x => x.Thinkess.Round(1)))
                    {
                        var ot = 1;
                        strs.Add(new List<string>()
                        {
                            lorlaVik.Maths.ToABC(odrs1++, true),
                            "Thinkness=" + g.Key.ToString() + "mm",
                            g.Count().ToString()
                        });

                        // The inner key is Height and Width, each formatted with no decimals. The
                        // Dimension cell therefore reads thickness x height x width.
                        foreach (var gi in g.GroupBy(x => x.Height.ToString("0") + "x" + x.Width.ToString("0")))
                        {
                            // The cells follow the header: the Length column receives Width, and
                            // the Width column receives Length for floors or Thinkess for walls.
                            strs.Add(new List<string>()
                            {
                                (ot++).ToString(),
                                gi.GroupNames(),
                                g.Key + "x" + gi.Key,
                                gi.FirstOrDefault().Width.ToString("0"),
                                (t == ItemType.Floor ?
                                    gi.FirstOrDefault().Length : gi.FirstOrDefault().Thinkess).ToString("0"),
                                gi.FirstOrDefault().Height.ToString("0"),
                                gi.Count().ToString()
                            });
                        }
                    }
                }

                odrs++;
            }

            // The header names eight tab-separated columns, but no row has more than seven cells,
            // so Note is never filled from here.
            var hd = "Odr.\tName\tDimension\tLength\tWidth\tHeight\tQuantity\tNote";
            // The same row list is passed for both row arguments. The storage path comes from
            // DefaultKpath for this class.
            lorlaVik.AutoCad.Counts.GetRealTablePoint(lorlaVik.Regs.DefaultKpath(typeof(S3DMans)),
                strs,
                strs, hd,
                "Table of quantities",
                "Copy Textheight Field");
        }

        /// <summary>
        /// Lists each distinct name once with its count in the group. For example, names A, A, B
        /// give "A (2), B (1)".
        /// </summary>
        public static string GroupNames(this IEnumerable<ItemCount> g)
        {
            return string.Join(", ", g.Select(x => x.Name).Distinct()
                .Select(x => x + g.Count(x1 => x1.Name == x).ToString(" (0)")));
        }

        /// <summary>
        /// Returns one record per selected Solid3d that has xdata for MyAppName. Solids without it
        /// are filtered out by ToDBS and yield nothing. The solids are opened with om, so writers
        /// must pass OpenMode.ForWrite.
        /// </summary>
        public static List<ItemCount> ReadItemCounts(this List<ObjectId> ids, Transaction tr, OpenMode om = OpenMode.ForRead)
        {
            var rs = new List<ItemCount>();
            var solids = ids.ToDBS<Solid3d>(tr, om,
                x => x.GetXDataForApplication(ItemBase.MyAppName) != null);

            foreach (var solid in solids)
            {
                // By default the record is built from the solid itself.
                var Item = new ItemCount(solid);
                Entity ent = null;

                // When IDNth returns a non-null id, the record is rebuilt from that entity with an
                // identity matrix. Extents and Solid3d are then set back from the solid, so the
                // sizes below still measure the solid.
                var refID = lorlaVik.AutoCad.Xdata.IDNth(solid, 1, ItemBase.MyAppName);
                if (refID != ObjectId.Null)
                {
                    ent = tr.GetObject(refID, OpenMode.ForRead) as Entity;
                    Item = new ItemCount(ent, Matrix3d.Identity);

                    Item.Extents3d = solid.Bounds.Value;
                    Item.Extents2d = new Extents3d(Item.Extents3d.MinPoint.NoZ(), Item.Extents3d.MaxPoint.NoZ());
                    Item.Solid3d = solid;
                }

                // For beams, B and H are read from Dimension when either is within 0.1 of zero.
                // Length is the curve length when the referenced entity is a Curve. Otherwise it
                // is the longer plan side, so plan extents of 6000 by 300 give 6000.
                if (Item.ItemType == ItemType.Beam)
                {
                    if (Item.B.Eq(0, 1e-1) || Item.H.Eq(0, 1e-1))
                        Item.ReadBxH(Item.Dimension);

                    Item.Width = Item.B;
                    Item.Height = Item.H;
                    Item.Length = ent is Curve c ? c.Length() : Maths.Max(Item.Extents2d.Width(), Item.Extents2d.Height());
                }
                else if (Item.ItemType == ItemType.Column)
                {
                    if (Item.B.Eq(0, 1e-1) || Item.H.Eq(0, 1e-1))
                        Item.ReadBxH(Item.Dimension);

                    Item.Width = Item.B;
                    Item.Height = Item.H;
                    // A column's length is its vertical span taken from the 3D extents.
                    Item.Length = Item.Extents3d.MaxPoint.Z - Item.Extents3d.MinPoint.Z;
                }
                else if (Item.ItemType == ItemType.Floor)
                {
                    // For a slab spanning X 0–8000, Y 0–5000 and Z 0–200, this gives Length 8000,
                    // Width 5000, and both Height and Thinkess 200.
                    Item.Height = Item.Extents3d.MaxPoint.Z - Item.Extents3d.MinPoint.Z;
                    Item.Thinkess = Item.Extents3d.MaxPoint.Z - Item.Extents3d.MinPoint.Z;
                    Item.Width = Item.Extents2d.MaxPoint.Y - Item.Extents2d.MinPoint.Y;
                    Item.Length = Item.Extents2d.MaxPoint.X - Item.Extents2d.MinPoint.X;
                }
                else if (Item.ItemType == ItemType.Wall)
                {
                    // For walls, Height comes straight from the solid's bounds. Width takes the
                    // longer plan side and Thinkess the shorter, so a 4000 by 200 plan gives Width
                    // 4000 and Thinkess 200. Length is left as the constructor set it.
                    Item.Height = solid.Bounds.Value.MaxPoint.Z - solid.Bounds.Value.MinPoint.Z;
                    Item.Width = Maths.Max(Item.Extents2d.Width(), Item.Extents2d.Height());
                    Item.Thinkess = Maths.Min(Item.Extents2d.Width(), Item.Extents2d.Height());
                }

                rs.Add(Item);
            }

            return rs;
        }

        /// <summary>
        /// To read data stored by AutoCAD WriteXML
        /// </summary>
        public static void ReadSimpleProperties(this object obj, ResultBuffer rb, int fromidx = 0)
        {
            // Entries before fromidx are skipped, and only ASCII string xdata entries are
            // examined.
            foreach (var v in rb.AsArray().Skip(fromidx))
            {
                if (v.TypeCode == (int)DxfCode.ExtendedDataAsciiString)
                {
                    var s = v.Value.ToString();
                    // A string wrapped in angle brackets is parsed as one XML element. Its
                    // non-empty Value attribute is handed to ReadXML to fill obj. Malformed text
                    // makes XElement.Parse throw, which ends the whole loop.
                    if (s.Left(1) == "<" && s.Right(1) == ">")
                    {
                        var x = XElement.Parse(s);
                        if (x.GetAttribute<string>("Value", "") != "")
                        {
                            lorlaVik.AutoCad.XmlIOs.ReadXML<object>(obj,
                                x.Attribute("Value").Value);
                        }
                    }
                    else
                    {
                        // Any other string is split on ":" after Rep. Only a result of exactly two
                        // non-blank parts is used, as trimmed property name and value. Anything
                        // else is ignored.
                        var ss = s.Rep(new string[] { ": ", ":" }).Split(":");
                        if (ss.Length == 2 && ss[0].Trim() != "" && ss[1].Trim() != "")
                            lorlaVik.AutoCad.XmlExtensions.SetProperty(obj, ss[0].Trim(), ss[1].Trim());
                    }
                }
            }
        }

        public static void TrimSolidsBySolids(this List<ObjectId> ids)
        {
            var db = lorlaVik.AutoCad.Curs.Database;

            lorlaVik.AutoCad.EDs.Princ($"\n\nTrimSolidsBySolids: " + ids.Count.ToString());

            var objs = new List<ItemCount>();

            using (var tr = lorlaVik.AutoCad.Curs.StartTransaction(db))
            {
                // The solids are opened for write because the boolean subtractions below modify
                // them.
                objs = ids.ReadItemCounts(tr, OpenMode.ForWrite);

                // Each key type has solids of the listed types subtracted from it: walls lose
                // beams, columns and floors, and columns lose beams and floors.
                Dictionary<ItemType, List<ItemType>> step = new Dictionary<ItemType, List<ItemType>>()
                {
                    {ItemType.Wall, new List<ItemType>{ ItemType.Beam, ItemType.Column, ItemType.Floor } }
                ,   {ItemType.Column, new List<ItemType>{ ItemType.Beam, ItemType.Floor } }
                };

                foreach (var st in step)
                {
                    // fs and gs are lazy queries that are re-run on every Count and foreach. objs
                    // does not change, so they return the same items each time.
                    var fs = objs.Where(x => x.ItemType == st.Key);
                    var gs = objs.Where(x => st.Value.Contains(x.ItemType));

                    lorlaVik.AutoCad.EDs.Princ($"Try with {st.Key} items/pris=" + fs.Count() + "/" + gs.Count());

                    if (fs.Count() == 0 || gs.Count() == 0) continue;

                    foreach (var i in fs)
                    {
                        // A candidate counts as near when the distance between centroids is below
                        // 0.51 times the sum of both bounding-box diagonals. With diagonals of
                        // 5000 and 3000 the limit is 4080, so centroids 4000 apart qualify and
                        // 4100 apart do not. Extents3d stays as read, while Centroid reflects
                        // earlier subtractions.
                        var near = gs.Where(x =>
                        {
                            var c1 = x.Solid3d.Centroid();
                            var c2 = i.Solid3d.Centroid();
                            var di = x.Extents3d.MinPoint.DistanceTo(x.Extents3d.MaxPoint) +
                            i.Extents3d.MinPoint.DistanceTo(i.Extents3d.MaxPoint);
                            var dc = c1.DistanceTo(c2);
                            var rt = 0.51;

                            return dc < rt * di;
                        });

                        // Diagnostics only: when nothing is near and there are fewer than 100 key
                        // items, the count is printed. Under 10 key items, each candidate's
                        // distance and limit are also printed.
                        if (near.Count() == 0 && fs.Count() < 100)
                        {
                            lorlaVik.AutoCad.EDs.Princ("                  nears=" + near.Count());
                            if(fs.Count() < 10)
                                lorlaVik.AutoCad.EDs.Princ("                  items: \n" + String.Join("\n", gs.Select(x =>
                                {
                                    var c1 = x.Solid3d.Centroid();
                                    var c2 = i.Solid3d.Centroid();
                                    var di = x.Extents3d.MinPoint.DistanceTo(x.Extents3d.MaxPoint)
                                    + i.Extents3d.MinPoint.DistanceTo(i.Extents3d.MaxPoint);
                                    var dc = c1.DistanceTo(c2);
                                    var rt = 0.51;

                                    return dc + "/" + (rt * di).ToString();
                                })));
                        }

                        foreach (var g in near)
                        {
                            try
                            {
                                lorlaVik.AutoCad.EDs.Princ($" BoolSubtract: at " + i.Extents3d.MiddleCenter().ToXYZ(g.Extents3d.MiddleCenter()));

                                // A clone of the neighbour is subtracted, so g's own solid is left
                                // as it was.
                                var sher = g.Solid3d.Clone() as Solid3d;

                                if (st.Key == ItemType.Wall || st.Key == ItemType.Column)
                                {
                                    i.Solid3d.BooleanOperation(BooleanOperationType.BoolSubtract, sher);
                                }
                                else
                                    i.Solid3d.BooleanOperation(BooleanOperationType.BoolSubtract, sher);
                            }
                            catch (Autodesk.AutoCAD.Runtime.Exception ee)
                            {
                                // A failed subtraction that raises an AutoCAD runtime exception is
                                // printed, and the loop moves on to the next neighbour. Other
                                // exception types propagate and leave the transaction uncommitted.
                                lorlaVik.AutoCad.EDs.Princ($" BoolSubtract: ee="+ ee.Message);
                            }
                        }
                    }
                }

                // All subtractions are written by this single commit. If the block is left before
                // this line, disposing the transaction aborts them.
                tr.Commit();
            }
        }

        /// <summary>
        /// Builds a Brep over the whole solid using a path with a null subentity. It walks the
        /// faces and, for each closed cylindrical base surface, compares the normal at the
        /// parameter midpoint with direction to a tolerance of 1e-2.
        /// </summary>
        public static List<SubentityId> GetSubs(this Solid3d solid, Vector3d direction, bool top)
        {
            var ids = new[] { solid.ObjectId };
            var fsp = new FullSubentityPath(ids, new SubentityId(SubentityType.Null, IntPtr.Zero));

            var rs = new List<SubentityId>();

            using (var brep = new Autodesk.AutoCAD.BoundaryRepresentation.Brep(fsp))
            {
                foreach (var f in brep.Faces)
                {
                    var surf = f.Surface;

                    if (surf is ExternalBoundedSurface ebs
                        && ebs.IsCylinder)
                    {
                        if (ebs.BaseSurface is Cylinder cy
                            && cy.IsClosed())
                        {
                            Vector3d normal = new Vector3d();
                            Point3d pt = new Point3d();
                            GetNormalAndPoint(surf, ref normal, ref pt);
                            if(lorlaVik.AutoCad.VectorExtensions.IsSameTo(normal, direction, 1e-2))
                            {

                            }
                        }
                        
                    }
                }
            }

            return rs;
        }

        private static void GetNormalAndPoint(this Autodesk.AutoCAD.Geometry.Surface surf, ref Vector3d normal, ref Point3d pt)
        {
            var envelopes = surf.GetEnvelope();
            // use the middle of the intervals for u and v, only works with flat roofs
            var edx = envelopes[0].LowerBound + (envelopes[0].Length / 2);
            // For example, a v envelope of 2 to 6 gives 2 + 4 / 2 = 4.
            var edy = envelopes[1].LowerBound + (envelopes[1].Length / 2);
            Point2d pointOnFace = new Point2d(edx, edy);

            // The surface is evaluated at that parameter pair, and its normal and 3D point are
            // returned through the ref arguments.
            var ptos = new PointOnSurface(surf, pointOnFace);
            normal = ptos.GetNormal(pointOnFace);
            pt = ptos.GetPoint(pointOnFace);
        }
    }
}
