/*
 * Finds junction points in a curve network, classifies each one by its branches, and also reads
 * placed junction blocks back. GetIntersectInforms gathers intersection and lone points, removes
 * duplicates, and calls FindDirectionList to get the branch angles around each point.
 * FindDirectionList finds those angles where a radius-15 circle crosses the curves, and the branch
 * count and angles then decide the junction label. ReadInform builds the same record from block
 * references. The DBObjectCollection overloads do a similar scan with a radius-5 circle.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik;
using lorlaVik.AutoCad;

namespace PrireTia
{
    class IntersectInform
        {
            /// <summary>
            /// Reta, Connected and M3D are each set by only one of the two constructors, so a
            /// record's origin decides which of them hold data.
            /// </summary>
            public Point3d Position = new Point3d();
            public double MainDirecion { get; set; }
            public double Reta = 0;
            public string LKType = "";
            public List<PointAndAngle> Connected { get; set; }
            public double Width = 0;
            public Matrix3d M3D;

            /// <summary>
            /// Used for computed junctions. Width stays 0 and M3D stays at its default.
            /// </summary>
            public IntersectInform(Point3d _pos, double _main, double _ret, string _lk, List<PointAndAngle> cn)
            {
                Position = _pos;
                MainDirecion = _main;
                Reta = _ret;
                LKType = _lk;
                Connected = cn;
            }
            /// <summary>
            /// Used for placed blocks. Reta stays 0 and Connected stays null.
            /// </summary>
            public IntersectInform(Point3d _pos, double _main, string _lk, double wn, Matrix3d m3d)
            {
                Position = _pos;
                MainDirecion = _main;
                LKType = _lk;
                Width = wn;
                M3D = m3d;
            }
        }
    static class IntersectInformExtensions
        {
            public static List<IntersectInform> GetIntersectInforms(this List<Curve> dbs)
            {
                List<IntersectInform> infs = new List<IntersectInform>();
            // Lone points are added to the intersections, so curve ends with nothing attached
            // still become junctions. RemoveDuplicate(0.1) then thins the combined list.
            var pts = dbs.Intersects(1).ToList();
            pts.Add(dbs.LonelyPoints(0.001));

            pts = pts.RemoveDuplicate(0.1).ToList();

            foreach (var bspt in pts)
                {
                    string lk = "";

                    List<PointAndAngle> pa2 = dbs.FindDirectionList(bspt);
                    if (pa2.Count == 0)
                    {
                        EDs.Princ("ds="+pa2.Count+" at "+bspt);
                        // A point with no branches is reported and skipped; the scan goes on
                        // with the next point.
                        continue;
                    }
                    else if (pa2.Count == 1)
                    {
                        lk = "LK1Way";
                    }
                    else
                    {
                        // sw135 needs exactly two branches whose angle gap is not within 0.1 of 0,
                        // π/2, 3π/2 or 2π. Angles 0 and 2.356 give true, and angles 0 and 1.571
                        // give false, which makes LK2Way.
                        bool sw135 = pa2.Count == 2 && !Maths.Between(Math.Abs(pa2[0].Angle - pa2[1].Angle), 0, 0.1)
                        && !Maths.Between(Math.Abs(pa2[0].Angle - pa2[1].Angle), Math.PI / 2, 0.1)
                        && !Maths.Between(Math.Abs(pa2[0].Angle - pa2[1].Angle), 1.5 * Math.PI, 0.1)
                        && !Maths.Between(Math.Abs(pa2[0].Angle - pa2[1].Angle), 2 * Math.PI, 0.1);
                        // Three or more branches mean LK3Way whatever their angles.
                        if (pa2.Count >= 3)
                            lk = "LK3Way";
                        else
                            if (sw135) lk = "LK135";
                        else
                            lk = "LK2Way";
                    }


                    // With exactly three branches, the direction is the one outside the opposite
                    // pair: 0, π/2 and π give π/2. Any other count uses the smallest angle.
                    var  a = pa2.Count==3? pa2.Select(x => x.Angle).ToList().MainDirection(): pa2[0].Angle;
                    // For one branch Reta is that branch's angle. Otherwise it is the gap between
                    // the two smallest angles.
                    double r = pa2.Count > 1 ? pa2[1].Angle - pa2[0].Angle : pa2[0].Angle;
                    infs.Add(new IntersectInform(bspt, a, r, lk, pa2));

                }
            return infs;
            }


            public static List<PointAndAngle> FindDirectionList(this List<Curve> dbs, Point3d bspt)
            {
                var a1 = new List<PointAndAngle>();

                // Each crossing of this circle with a curve gives one branch angle from the point.
                // An angle within 0.0001 of one already kept is skipped, so overlapping curves
                // count once.
                var cc = new Circle(bspt, Vector3d.ZAxis, 15);

                foreach (var v in dbs)
                {
                    var pc = new Point3dCollection();
                    cc.IntersectWith(v, Intersect.OnBothOperands, pc, IntPtr.Zero, IntPtr.Zero);
                    foreach (Point3d p in pc)
                    {
                        var z1 = bspt.Angle2d(p);
                        // The connected curve stored is the first one within 0.1 of the crossing,
                        // which may differ from v.
                        if (!a1.Any(x => x.Angle.Eq(z1, 0.0001))) a1.Add(new PointAndAngle(bspt, z1, bspt.Far(v.StartPoint, v.EndPoint), dbs.FirstOrDefault(x => x.MinDist(p).Eq(0, 0.1))));
                    }
                }

                a1 = a1.OrderBy(x => x.Angle).ToList();




                return a1;
            }
            public static List<IntersectInform> ReadInform(this ObjectIdCollection ids)
            {
                var infs = new List<IntersectInform>();
                // Ids that do not open as block references are skipped. Rotation becomes the main
                // direction, and a missing Width property reads as 0.
                using (var trans = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId id in ids)
                    {
                        var v = trans.GetObject(id, OpenMode.ForRead) as BlockReference;
                        if (v == null) continue;

                        infs.Add(new IntersectInform(v.Position, v.Rotation, v.RealName(), v.DoubleProperty("Width", 0), v.BlockTransform));
                    }
                    trans.Commit();
                }
                return infs;
            }
            public static double MainDirection(this DBObjectCollection dbs, Point3d bspt, ref bool sw2way, ref bool sw135,ref double a)
            {
                var a1 = dbs.FindDirection(bspt);
                // sw2way means two branches that are roughly perpendicular, with a gap within 0.1
                // of π/2 or 3π/2.
                sw2way = a1.Count == 2 && (Maths.Between(Math.Abs(a1[0] - a1[1]), Math.PI / 2, 0.1) || Maths.Between(Math.Abs(a1[0] - a1[1]), 1.5 * Math.PI, 0.1));
                sw135 = a1.Count == 2 && !Maths.Between(Math.Abs(a1[0] - a1[1]), 0, 0.1)
                    && !Maths.Between(Math.Abs(a1[0] - a1[1]), Math.PI / 2, 0.1)
                    && !Maths.Between(Math.Abs(a1[0] - a1[1]), 1.5 * Math.PI, 0.1)
                    && !Maths.Between(Math.Abs(a1[0] - a1[1]), 2 * Math.PI, 0.1);
                // At least two directions must be found here, or indexing a1[1] fails.
                a = a1[1] - a1[0];
                return a1.MainDirection();
            }
            public static List<double> FindDirection(this DBObjectCollection dbs, Point3d bspt)
            {
                var a1 = new List<double>();

                // Non-curve objects are skipped, and angles within 0.001 of one already kept count
                // once. The result is sorted ascending.
                var cc = new Circle(bspt, Vector3d.ZAxis, 5);

                foreach (var v in dbs)
                {
                    if (!(v is Curve cv)) continue;
                    var pc = new Point3dCollection();
                    cc.IntersectWith(cv, Intersect.OnBothOperands, pc, IntPtr.Zero, IntPtr.Zero);
                    if (pc.Count > 0)
                        foreach (Point3d p in pc)
                        {
                            var z2 = bspt.Angle2d(p);
                            if (!a1.Any(x => x.Eq(z2, 0.001))) a1.Add(z2);
                        }
                }
                a1.Sort();
                return a1;
            }
            public static double MainDirection(this List<double> ds)
            {
                // The first pair found to be π apart within 0.01 makes the method return the first
                // value outside that pair, so {0, π/2, π} gives π/2. A pair with no other value
                // gives 0, and no opposite pair gives ds[0]. An empty list fails here.
                var a1 = ds[0];
                for (int i = 0; i < ds.Count - 1; i++)
                {
                    for (int j = i + 1; j < ds.Count; j++)
                    {
                        if (Math.Abs(Math.Abs(ds[j] - ds[i]) - Math.PI) < 0.01)
                        {
                            return ds.Where(x => x != ds[j] && x != ds[i]).FirstOrDefault();
                        }
                    }
                }
                return a1;
            }
        }
}
