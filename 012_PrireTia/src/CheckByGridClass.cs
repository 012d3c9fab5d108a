/*
 * Snaps single-segment curves onto the nearest grid line parallel to them. Each curve is first
 * made parallel to its grid, then shifted so its perpendicular offset from the grid becomes the
 * rounded value. The input curves are edited in place only when apply is true. The returned list
 * holds the curves that were, or would be, changed.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;
using System;
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using lorlaVik.AutoCad;
using CurveExtensions = lorlaVik.AutoCad.CurveExtensions;
using lorlaVik;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using static lorlaVik.AutoCad.EDs;
using BLK = Autodesk.AutoCAD.DatabaseServices.BlockReference;
using Form = System.Windows.Forms.Form;
using ltp = Autodesk.AutoCAD.DatabaseServices.LinetypeTable;

namespace PrireTia
{
    static class CheckByGridClass
    {
        /// <summary>
        /// d3 is the distance tolerance for merging points, matching parallel grids and detecting
        /// slant, and RoundByNumber is the step the offset is rounded to; empty inputs return an
        /// empty list.
        /// </summary>
        public static List<Curve> CheckByGrids(this List<Curve> cvs, List<Line> grids, bool apply = true, double d3 = 3, double RoundByNumber = 0.5)
        {
            List<Curve> R = new List<Curve>();
            if (cvs.Count > 0 && grids.Count > 0)
            {
                List<Point3d> d11 = new List<Point3d>();
                List<Point3d> d12 = new List<Point3d>();
                foreach (Curve cv in cvs)
                {
                    var p3s = cv.Coordinates().RemoveDuplicate(d3).RemoveStraight(d3);
                    // Only curves that reduce to one straight segment at least d3 long are
                    // handled; curves with real bends are skipped.
                    if (p3s.Count > 2 || p3s.Dist(0, 1) < d3) continue;
                    Vector3d vl = p3s[0].GetVectorTo(p3s[1]).GetNormal();
                    // Among the grids parallel to the segment, the one closest to the curve's
                    // midpoint is used.
                    Line grid = grids.Where(x => { var pts = x.StartPoint.GetVectorTo(x.EndPoint); pts = pts.GetNormal(); return pts.IsParallelTo(vl, new Tolerance(0.1, d3)); })
                        .OrderBy(x => cv.MidPoint().MinDist(x)).FirstOrDefault();
                    if (grid != null)
                    {
                        var d1 = cv.StartPoint.MinDist(grid, true);
                        var d2 = cv.EndPoint.MinDist(grid, true);
                        var dm = cv.MidPoint().MinDist(grid, true);
                        if (cvs.Count < 3) EDs.Princ("d1/d2/dm=" + d1 + "/" + d2 + "/" + dm);
                        // If the two ends' offsets from the grid differ by more than d3, the curve
                        // is not parallel to its grid, so it is only reported.
                        if ((d1 - d2).Abs() > d3)//must check for parallel
                        {
                            EDs.WriteLine("Line xéo: " + cv.ToXY());
                        }
                        else
                        {
                            if ((d1 - d2).Abs() > 0.00001 || (d1 - dm).Abs() > 0.00001)
                            {
                                Point3d p1 = p3s[0], p2 = p3s[1];
                                //#1 check directional
                                p2 = p1 + p1.GetClosestPointTo(grid, true).GetVectorTo(p2.GetClosestPointTo(grid, true));
                                // The new end is accepted only if it stays within d3 of the old
                                // one.
                                if (p2.Dist2d(p3s[1]) < d3)//directional not reverse
                                {
                                    EDs.Princ("CheckByGrids: Change to match directional from " + p3s[1].ToXY(p2));
                                    d12.Add(p3s[1]);
                                    p3s[1] = p2;
                                    if (apply) cv.Set(p3s);
                                    if (!R.Contains(cv)) R.Add(cv);
                                }
                            }

                            // The start's perpendicular offset is compared with its rounded value,
                            // and nothing moves if they already match.
                            var p4 = p3s[0].GetClosestPointTo(grid, true);//#2 Check đk vòng tròn
                            d1 = p4.Dist2d(p3s[0]);
                            if (!d1.Eq(d1.RoundByNumber(RoundByNumber)))
                            {

                                // With the default step of 0.5, offsets below 1.25 become 0, which
                                // puts the curve on the grid.
                                if (d1 < 2.5 * RoundByNumber) d1 = 0;
                                var dx = p3s[0].GetVectorTo(p3s[1]);
                                // Each end is placed at the rounded offset along its own
                                // perpendicular from the grid, keeping the side it was on. The end
                                // is first carried by the original span, so its position along the
                                // grid is kept.
                                p3s[0] = p4 + p4.GetVectorTo(p3s[0]).GetNormal() * d1.RoundByNumber(RoundByNumber);
                                p3s[1] = p3s[0] + dx;
                                p4 = p3s[1].GetClosestPointTo(grid, true);
                                p3s[1] = p4 + p4.GetVectorTo(p3s[1]).GetNormal() * d1.RoundByNumber(RoundByNumber);

                                if (cvs.Count < 10)
                                {
                                    EDs.Princ("d1.RoundByNumber(RoundByNumber)=" + d1.RoundByNumber(RoundByNumber));
                                    EDs.Princ(cv.ToXY());
                                    EDs.Princ(p3s.ToXY());
                                }
                                if (apply) using (var tr = Curs.Start())
                                    {
                                        cv.Set(p3s, tr);
                                    }

                                // A curve changed by both steps is listed once.
                                if (!R.Contains(cv)) R.Add(cv);

                            }
                        }
                    }
                    else EDs.Princ("Not found grid at " + cv.ToXY());
                }

                EDs.Princ("\nmatch_Start_End");
            }
            return R;
        }
    }
}
