/*
 * A two-point segment built on Cv3d. Intersection tests work by writing the segment as a flattened
 * Line with Database2ndEnt, opening it for write and calling AutoCAD's curve intersection. The
 * constructor also writes such a Line, so each new or cloned Ln3d adds an entity. The extension
 * class lifts the single-segment operations to lists and turns Extents3d, Line and Polyline
 * objects into segment lists.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using AutoToc;
using lorlaVik.Common;
using System;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Ln3d : Cv3d
    {
        /// <summary>
        /// ObjectId records the Line written at construction; later Move calls do not update that
        /// entity.
        /// </summary>
        public Ln3d(Point3d p1, Point3d p2)
        {
            StartPoint = p1;
            EndPoint = p2;
            ObjectId = ToDatabase();
        }
        /// <summary>
        /// The step is length / n, and each i that 2.FromTo(n) yields gives a point (i - 1) * step
        /// along the segment. For example, length 10 with n = 5 gives a step of 2, and i = 2 lands
        /// 2 units from the start. With n = 0 the step is infinite.
        /// </summary>
        public List<Point3d> GetSamplePoints(int n)
        {
            double step = StartPoint.GetDistanceTo(EndPoint) / n;

            List<Point3d> output = new();
            foreach (var item in 2.FromTo(n).Select(i => (i - 1) * step))
                output.Add(StartPoint + (EndPoint - StartPoint).GetNormal() * item);
            return output;
        }

        /// <summary>
        /// Writes the other segment, opens it and disposes it after the test; CrossP(Curve) then
        /// writes this segment too. A null argument gives false.
        /// </summary>
        public bool CrossP(Ln3d thatl3d, Intersect tp)
        {
            if (thatl3d != null)
            {
                using var ugg = (Curve)thatl3d.ToDatabase().GetObject(OpenMode.ForWrite);
                var cross = CrossP(ugg, tp);
                return cross;
            }
            return false;
        }
        /// <summary>
        /// Both segments are written before intersecting. pt is the first intersection point, or
        /// the default point when there is none or the argument is null.
        /// </summary>
        public bool CrossP(Ln3d thatl3d, out Point3d pt, Intersect tp = Intersect.OnBothOperands)
        {
            if (thatl3d != null)
            {
                using var ugg = (Curve)thatl3d.ToDatabase().GetObject(OpenMode.ForWrite);
                using var dai = this.ToDatabase().GetObject(OpenMode.ForWrite) as Curve;
                var crosspts = dai.IntersectWithPoints(ugg, tp);
                pt = crosspts.FirstOrDefault();
                return crosspts.Count > 0;
            }
            pt = new Point3d();
            return false;
        }

        /// <summary>
        /// Returns the first intersection point. If there is none, or the argument is null, it
        /// returns the default point, which cannot be told apart from a real crossing at the
        /// origin.
        /// </summary>
        public Point3d Cross(Ln3d thatl3d, Intersect tp)
        {
            if (thatl3d != null)
                using (var ugg = (Curve)thatl3d.ToDatabase().GetObject(OpenMode.ForWrite))
                {
                    var cross = Cross(ugg, tp);
                    return cross.FirstOrDefault();
                }
            return new Point3d();
        }
        /// <summary>
        /// Adds at most one point, the first crossing, for each segment; a null list gives an empty
        /// result.
        /// </summary>
        public List<Point3d> Cross(List<Ln3d> thatl3d, Intersect tp)
        {
            List<Point3d> output = new();
            if (thatl3d != null)
                foreach (var item in thatl3d)
                    if (CrossP(item, out Point3d pt, tp))
                        output.Add(pt);
            return output;
        }
        /// <summary>
        /// For each segment, the points returned by CrossEndPoint are gathered, with
        /// tolerance_Percent passed through unchanged.
        /// </summary>
        public List<Point3d> CrossEndDirection(List<Ln3d> thatl3d, Intersect tp, double tolerance_Percent = .01)
        {
            List<Point3d> output = new();
            if (thatl3d != null)
                foreach (var item in thatl3d)
                    output.AddRange(CrossEndPoint(item, tp, tolerance_Percent));
            return output;
        }
        public List<Point3d> CrossStartDirection(List<Ln3d> thatl3d, Intersect tp, double tolerance_Percent = .01)
        {
            List<Point3d> output = new();
            if (thatl3d != null)
                foreach (var item in thatl3d)
                    output.AddRange(CrossStartPoint(item, tp, tolerance_Percent));
            return output;
        }
        /// <summary>
        /// The box is first split into its rectangle edges.
        /// </summary>
        public List<Point3d> Cross(Extents3d e3d, Intersect tp)
        {
            return Cross(e3d.ToLn3dList(), tp);
        }
        /// <summary>
        /// All boxes' edges are merged into one list, so a point is produced for each edge that is
        /// crossed.
        /// </summary>
        public List<Point3d> Cross(List<Extents3d> e3d, Intersect tp)
        {
            return Cross(e3d.SelectMany(u => u.ToLn3dList()).ToList(), tp);
        }
        /// <summary>
        /// Stops at the first crossing segment. A null or empty list gives false.
        /// </summary>
        public bool CrossP(List<Ln3d> thatl3d, Intersect tp)
        {
            if (thatl3d != null)
                foreach (var item in thatl3d)
                    if (CrossP(item, tp))
                        return true;
            return false;
        }
        public bool CrossP(IEnumerable<Ln3d> thatl3d, Intersect tp)
        {
            if (thatl3d != null)
                foreach (var item in thatl3d)
                    if (CrossP(item, tp))
                        return true;
            return false;
        }

        /// <summary>
        /// Points come back in the order IntersectWithPoints returns them.
        /// </summary>
        public List<Point3d> Cross(Curve pline, Intersect tp = Intersect.OnBothOperands)
        {
            using var dai = this.ToDatabase().GetObject(OpenMode.ForWrite) as Curve;
            return dai.IntersectWithPoints(pline, tp);
        }

        public bool CrossP(Curve pline, Intersect tp = Intersect.OnBothOperands)
        {
            using var dai = ToDatabase().GetObject(OpenMode.ForWrite) as Curve;
            return dai.CrossP(pline, tp);
        }

        /// <summary>
        /// Projects onto the infinite line, so the result can lie beyond the endpoints. MinDist
        /// measures to the bounded segment instead. For the segment (0,0)-(10,0) and the point
        /// (15,3), Project gives (15,0) and MinDist gives about 5.83.
        /// </summary>
        public Point3d Project(Point3d pt)
        {
            return new Line3d(StartPoint, EndPoint).GetClosestPointTo(pt).Point;
        }

        public double MinDist(Point3d pt)
        {
            return new LineSegment3d(StartPoint, EndPoint).GetDistanceTo(pt);
        }

        /// <summary>
        /// Uses Heron's formula: twice the triangle's area divided by the base gives the distance
        /// to the infinite line. For example, (0,0)-(4,0) with the point (1,3) gives s ≈ 5.70 and
        /// area 6, so 2·6/4 = 3. A zero-length segment divides by zero.
        /// </summary>
        public double Dist2d(Point3d pt)
        {
            double ab = StartPoint.GetDistanceTo(EndPoint);
            double bc = StartPoint.GetDistanceTo(pt);
            double ca = pt.GetDistanceTo(EndPoint);
            double s = (ab + bc + ca) / 2.0;
            return 2 * Math.Sqrt(s * (s - ab) * (s - bc) * (s - ca)) / ab;
        }

        /// <summary>
        /// Only X and Y are printed, each rounded to 5 places, e.g. "0,0=&gt;10,0".
        /// </summary>
        public override string ToString()
        {
            return $"{Math.Round(StartPoint.X, 5)},{Math.Round(StartPoint.Y, 5)}=>{Math.Round(EndPoint.X, 5)},{Math.Round(EndPoint.Y, 5)}";
        }

        /// <summary>
        /// Z is dropped from both ends. The Line is disposed once Database2ndEnt returns, and only
        /// its id is kept.
        /// </summary>
        public ObjectId ToDatabase()
        {
            using Line line = new(new Point3d(StartPoint.X, StartPoint.Y, 0), new Point3d(EndPoint.X, EndPoint.Y, 0));
            return line.Database2ndEnt();
        }


        /// <summary>
        /// Only the stored points move; the entity written at construction stays where it was.
        /// </summary>
        public void Move(Matrix3d m3d)
        {
            StartPoint = m3d * StartPoint;
            EndPoint = m3d * EndPoint;
        }
        /// <summary>
        /// Offsets that are all zero use the identity matrix.
        /// </summary>
        public void Move(double x = 0, double y = 0, double z = 0)
        {
            var tt = x != 0 || y != 0 || z != 0 ? Matrix3d.Displacement(new Vector3d(x, y, z)) : Matrix3d.Identity;
            StartPoint = tt * StartPoint;
            EndPoint = tt * EndPoint;
        }
        public void Move(Vector3d v3d)
        {
            var tt = Matrix3d.Displacement(v3d);
            StartPoint = tt * StartPoint;
            EndPoint = tt * EndPoint;
        }

        /// <summary>
        /// Builds a new Ln3d, so a new Line is also written.
        /// </summary>
        public Ln3d Clone()
        {
            Point3d p1 = StartPoint + new Vector3d(0, 0, 0);
            Point3d p2 = EndPoint + new Vector3d(0, 0, 0);
            return new Ln3d(p1, p2);
        }
        public Ln3d Clone(Vector3d v3d)
        {
            Point3d p1 = StartPoint + v3d;
            Point3d p2 = EndPoint + v3d;
            return new Ln3d(p1, p2);
        }
    }




    public static class Ln3dExtensions
    {
        public static Point3d Project(this Point3d pt, Ln3d ln) => ln.Project(pt);
        public static double MinDist(this Point3d pt, Ln3d ln) => ln.MinDist(pt);

        public static List<Ln3d> Clone(this List<Ln3d> lns) => lns.Select(u => u.Clone()).ToList();
        public static List<Ln3d> Clone(this List<Ln3d> lns, Vector3d v3d) => lns.Select(u => u.Clone(v3d)).ToList();
        public static void Move(this List<Ln3d> lns, double x = 0, double y = 0, double z = 0) { lns.ForEach(u => u.Move(x, y, z)); }
        public static void Move(this List<Ln3d> lns, Vector3d v3d) { lns.ForEach(u => u.Move(v3d)); }

        /// <summary>
        /// Returns true as soon as any segment in lns crosses any segment in thatlns. Every test
        /// writes temporary lines.
        /// </summary>
        public static bool CrossP(this IEnumerable<Ln3d> lns, IEnumerable<Ln3d> thatlns, Intersect tp = Intersect.OnBothOperands)
        {
            foreach (var ln in lns)
                if (ln.CrossP(thatlns, tp))
                    return true;
            return false;
        }
        public static List<Ln3d> ToLn3dList(this Extents3d e3d)
        {
            return new Rectangle(e3d).ToLn3dList();
        }
        public static Ln3d ToLn3d(this Line cv)
        {
            return new(cv.StartPoint, cv.EndPoint);
        }
        /// <summary>
        /// A Line gives one segment. A Polyline gives one segment for each pair of consecutive
        /// vertices, NumberOfVertices - 1 in all, so a closed polyline's last-to-first edge is not
        /// included, e.g. 4 vertices give 3 segments. Any other curve gives an empty list.
        /// </summary>
        public static List<Ln3d> ToLn3dList(this Curve cv)
        {
            List<Ln3d> output = new();
            if (cv is Line line)
                output.Add(line.ToLn3d());
            else if (cv is Polyline pl)
                for (int i = 0; i < pl.NumberOfVertices; i++)
                {
                    if (i + 1 >= pl.NumberOfVertices)
                        continue;
                    var seg = pl.GetLineSegmentAt(i);
                    output.Add(new Ln3d(seg.StartPoint, seg.EndPoint));
                }

            return output;
        }

        public static List<Ln3d> ToLn3dList(this List<Curve> cvs)
        {
            List<Ln3d> output = new();
            foreach (Curve cv in cvs)
                output.AddRange(cv.ToLn3dList());
            return output;
        }
        /// <summary>
        /// Each segment is written again and gets a new id, separate from the one recorded at
        /// construction.
        /// </summary>
        public static ObjectIdCollection ToDatabase(this List<Ln3d> lns)
        {
            ObjectIdCollection ids = new();
            foreach (var ln in lns)
                ids.Add(ln.ToDatabase());

            return ids;
        }
    }
}
