/*
 * Ln3d models a straight 3D segment on top of Cv3d and keeps MidPoint, Length and the two-point
 * Coordinates list in step with its endpoints. Intersection queries pass the endpoints to the
 * Point3d CrossP/Cross extensions with an Intersect mode that decides whether either segment is
 * extended. Overloads for rectangles, curves and segment lists first break their input into Ln3d
 * pieces and then test each one. ToDatabase writes plain Line entities into the current space of
 * the working database in one committed transaction. The extension class adds list helpers for
 * conversion, cloning, moving, open-end detection and probing a vertex chain.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;


namespace lorlaVik.AutoCad.BaseObject
{
    public class Ln3d : Cv3d
    {

        public Point3d StartPoint { get; set; }
        public Point3d EndPoint { get; set; }

        public Ln3d(Point3d p1, Point3d p2)
        {
            StartPoint = p1;
            EndPoint = p2;
            // Midpoint, length and Coordinates are worked out once here; code that assigns
            // StartPoint or EndPoint directly leaves them stale, while the Move methods refresh
            // MidPoint and Coordinates.
            MidPoint = StartPoint.MidPointTo(p2);
            Length = StartPoint.DistanceTo(EndPoint);
            Coordinates = new List<Point3d>() { StartPoint, EndPoint };
        }

        public Vector3d Normal {  get { return StartPoint.GetVectorTo(EndPoint).GetNormal(); } }

        public List<Point3d> GetSamplePoints(int n)
        {
            var list = new List<Point3d>();
            // A segment whose length Eq treats as zero, or fewer than two divisions, yields just
            // the two endpoints.
            if (StartPoint.DistanceTo(EndPoint).Eq(0) || n < 2) list = new List<Point3d> { StartPoint, EndPoint };
            else
            {
                // Steps of Length/n are taken from the start until the next step would pass Length
                // plus a tenth of a step. For Length 10 and n 4, d is 2.5 and the points fall at
                // 0, 2.5, 5, 7.5 and 10; the next one, at 12.5, is beyond 10.25, so n+1 points
                // come back. The slack absorbs rounding so the final step is not lost.
                var d = Length / ( n );
                var v = StartPoint.GetVectorTo(EndPoint).GetNormal()* d;
                int i = 0;
                var p =StartPoint;
                list.Add(p);
                while ( (p + v).DistanceTo(StartPoint)< Length + 0.1 * d )
                {
                    p += v;
                    list.Add(p);
                    ++i;
                }
                // EndPoint is appended only when the last step stopped more than a tenth of a step
                // short of it, so the end is never listed twice.
                if (list.Last().DistanceTo(EndPoint) > 0.1 * d) list.Add(EndPoint);
            }
            return list;
        }
        public bool CrossP(Ln3d thatl3d, out Point3d pt, Intersect tp = Intersect.OnBothOperands)
            => StartPoint.CrossP(EndPoint, thatl3d.StartPoint, thatl3d.EndPoint, out pt, tp);
        public bool CrossP(Ln3d thatl3d, Intersect tp)
            => StartPoint.CrossP(EndPoint, thatl3d.StartPoint, thatl3d.EndPoint, tp);
        public Point3d Cross(Ln3d thatl3d, Intersect tp) => StartPoint.Cross(EndPoint, thatl3d.StartPoint, thatl3d.EndPoint, tp);
        public List<Point3d> Cross(List<Ln3d> thatl3d, Intersect tp)
        {
            var pts = new List<Point3d>();
            // Only pairs for which CrossP reports an intersection contribute; segments that do not
            // meet add nothing.
            foreach (var l in thatl3d) if (CrossP(l, out Point3d pt, tp)) pts.Add(pt);
            return pts;
        }
        /// <summary>
        /// Keeps hits whose vector from StartPoint passes IsSameTo against the start-to-end vector,
        /// ordered by 2D distance from StartPoint, so the first item is the nearest hit ahead of
        /// the end.
        /// </summary>
        public List<Point3d> CrossEndDirection(List<Ln3d> thatl3d, Intersect tp, double tolerance_Percent = 0.01)
            => Cross(thatl3d, tp).Where(x => StartPoint.GetVectorTo(x).IsSameTo(StartPoint.GetVectorTo(EndPoint), tolerance_Percent))
            .OrderBy(x => x.Dist2d(StartPoint)).ToList();
        /// <summary>
        /// Mirror of CrossEndDirection: hits lying beyond StartPoint as seen from EndPoint, nearest
        /// to EndPoint first.
        /// </summary>
        public List<Point3d> CrossStartDirection(List<Ln3d> thatl3d, Intersect tp, double tolerance_Percent = 0.01)
            => Cross(thatl3d, tp).Where(x => EndPoint.GetVectorTo(x).IsSameTo(EndPoint.GetVectorTo(StartPoint), tolerance_Percent))
            .OrderBy(x => x.Dist2d(EndPoint)).ToList();
        public List<Point3d> Cross(Extents3d e3d, Intersect tp) { return Cross(e3d.ToLn3dList(), tp); }

        public List<Point3d> Cross(List<Extents3d> e3d, Intersect tp)
        {
            List<Point3d> pts = new List<Point3d>();
            foreach (var  v in e3d) pts.Add(Cross(v, tp));
            return pts;

        }
        public bool CrossP(List<Ln3d> thatl3d, Intersect tp) => thatl3d.Any(x => StartPoint.CrossP(EndPoint, x.StartPoint, x.EndPoint, tp));
        public bool CrossP(IEnumerable<Ln3d> thatl3d, Intersect tp) => thatl3d.Any(x => StartPoint.CrossP(EndPoint, x.StartPoint, x.EndPoint, tp));
        public double Dist2d(Point3d pt)
        {
            var minDist = double.MaxValue;
            // When the Point3d Dist2d extension reports failure, double.MaxValue is returned
            // instead of a distance.
            if (pt.Dist2d(StartPoint, EndPoint, out double dist2d)) minDist = Math.Min(minDist, dist2d);
            return minDist;
        }
        public override string ToString()
        {
            return StartPoint.ToString() + " " + EndPoint.ToString();
        }
        public ObjectId ToDatabase()
        {
            ObjectId id = ObjectId.Null;
            var db = HostApplicationServices.WorkingDatabase;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                // The current space is opened for write; the last argument also allows opening it
                // when it sits on a locked layer.
                BlockTableRecord btr2 = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                var line = new Line(StartPoint, EndPoint);
                id = btr2.AppendEntity(line);
                tr.AddNewlyCreatedDBObject(line, true);
                tr.Commit();
            }
            return id;
        }

        public void Move(Matrix3d m3d)
        {
            StartPoint = StartPoint.TransformBy(m3d);
            EndPoint = EndPoint.TransformBy(m3d);
            MidPoint = MidPoint.TransformBy( m3d );
            Coordinates = new List<Point3d>() { StartPoint, EndPoint };
        }
        public void Move(double x = 0, double y = 0, double z = 0) => Move(new Vector3d( x,y,z ));
        public void Move(Vector3d v3d)
        {
            StartPoint += v3d;
            EndPoint += v3d;
            MidPoint += v3d;
            Coordinates = new List<Point3d>() { StartPoint, EndPoint };
        }
        public Ln3d Clone() => new Ln3d(StartPoint, EndPoint);
        public Ln3d Clone(Vector3d v3d) => new Ln3d(StartPoint.Move(v3d), EndPoint.Move(v3d));
        public List<Point3d> Cross(Curve pline, Intersect tp = Intersect.OnBothOperands) 
            => Cross(pline.Explode<Curve>().Select(c=>new Ln3d(c.StartPoint,c.EndPoint)).ToList(),tp);
        public bool CrossP(Curve pline, Intersect tp = Intersect.OnBothOperands) 
            => CrossP(pline.Explode<Curve>().Select(c => new Ln3d(c.StartPoint, c.EndPoint)).ToList(),tp);
        public Point3d Project(Point3d pt)
        {
            // Builds a line through pt along the segment direction turned a quarter turn by
            // RotateBy and intersects it with both lines extended, so the foot of the
            // perpendicular may lie outside the segment and MinDist measures to the unbounded
            // line.
            Ln3d l3d = new Ln3d(pt, pt + (StartPoint.GetVectorTo(EndPoint).RotateBy(Math.PI / 2)));
            return Cross(l3d, Intersect.ExtendBoth );
        }
        public double MinDist(Point3d pt) => Project(pt).DistanceTo(pt);
    }
    public static class Ln3dExtensions
    {
        /// <summary>
        /// An endpoint is lonely when no other endpoint lies within tol; the count includes the
        /// point itself, so a count of 1 means it stands alone. Two lines sharing a corner return
        /// only their two far ends. Each point is compared with every other one.
        /// </summary>
        public static List<Point3d> LonelyPoints(this List<Ln3d> dbs, double tol = 0.001)
        {
            var list = new List<Point3d>();
            var allpts = new List<Point3d>();
            foreach (var l3d in dbs)
            {
                allpts.Add(l3d.StartPoint);
                allpts.Add(l3d.EndPoint);
            }
            foreach (var pt1 in allpts)
            {
                if (allpts.Count( x=>x.DistanceTo(pt1) < tol ) <= 1) list.Add(pt1);
            }
            return list;
        }
        /// <summary>
        /// The probe runs 1000 units along Y from p1, but since only that probe line is extended,
        /// its length does not limit the result.
        /// </summary>
        public static Point3d GetIntersectX(this List<Point3d> pts, Point3d p1) => pts.GetIntersect( p1, p1.Move( 0,1000,0));
        public static Point3d GetIntersect( this List<Point3d> pts, Point3d p1, Point3d p2)
        {
            var l3d = new Ln3d(p1,p2);
            if (pts.Count > 1)
            {
                var ln3ds = new List<Ln3d>();
                // Consecutive vertices closer than 0.00001 in 2D are skipped so that no
                // zero-length segment enters the intersection.
                for (int i = 1; i< pts.Count; i++) if (pts[i].Dist2d(pts[i-1]) > 0.00001) ln3ds.Add(new Ln3d(pts[i-1], pts[i]));
                // Returns the first hit in segment order, or the default Point3d when the probe
                // meets no segment; fewer than two points throw below.
                return l3d.Cross(ln3ds, Intersect.ExtendThis).FirstOrDefault();
            }
            throw new Exception("Khong tim thay giao diem");
        }
        public static Point3d Project(this Point3d pt, Ln3d ln) => ln.Project(pt);
        public static double MinDist(this Point3d pt, Ln3d ln) => pt.Project(ln).DistanceTo(pt);
        public static List<Ln3d> Clone( this List<Ln3d> lns) => lns.Select(x=>x.Clone()).ToList();
        public static List<Ln3d> Clone(this List<Ln3d> lns, Vector3d v3d) => lns.Select(x => x.Clone(v3d)).ToList();
        public static void Move(this List<Ln3d> lns, double x = 0, double y = 0, double z = 0) => lns.Move(new Vector3d( x,y,z ));
        public static void Move(this List<Ln3d> lns, Vector3d v3d) { foreach( var l in lns) l.Move( v3d ); }
        public static bool CrossP(this IEnumerable<Ln3d> lns, IEnumerable<Ln3d> thatlns, Intersect tp = Intersect.OnBothOperands) 
        { return lns.Any(x => x.CrossP(thatlns, tp)); }
        public static List<Ln3d> ToLn3dList( this Extents3d e3d)
        {
            // The four edges run MinPoint, TopLeft, MaxPoint, BottomRight and back to MinPoint,
            // giving a closed loop.
            return new List<Ln3d>
            {
                new Ln3d(e3d.MinPoint, e3d.TopLeft()),
                new Ln3d(e3d.TopLeft(), e3d.MaxPoint),
                new Ln3d(e3d.MaxPoint, e3d.BottomRight()),
                new Ln3d(e3d.BottomRight(), e3d.MinPoint),
            };
        }
        public static Ln3d ToLn3d( this Line cv ) => new Ln3d(cv.StartPoint, cv.EndPoint );
        /// <summary>
        /// Each exploded piece becomes its chord from start to end, so arcs are treated as straight
        /// segments; Cross(Curve) and CrossP(Curve) above do the same.
        /// </summary>
        public static List<Ln3d> ToLn3dList(this Curve cv) => cv.Explode<Curve>().Select(x => new Ln3d(x.StartPoint, x.EndPoint)).ToList();
        public static List<Ln3d> ToLn3dList( this List<Curve> cvs)
        {
            var list = new List<Ln3d>();
            foreach( Curve cv in cvs ) list.AddRange(cv.ToLn3dList());
            return list;
        }
        public static ObjectIdCollection ToDatabase( this List<Ln3d> lns)
        {
            ObjectIdCollection id = new ObjectIdCollection();
            var db = HostApplicationServices.WorkingDatabase;
            // All lines are added in one transaction, and the returned ids follow the order of the
            // list.
            using (var tr = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord btr2 = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite, false, true) as BlockTableRecord;
                foreach ( var l in lns )
                {
                    var line = new Line(l.StartPoint, l.EndPoint);
                    id.Add(btr2.AppendEntity(line));
                    tr.AddNewlyCreatedDBObject(line, true);
                }
                tr.Commit();
            }
            return id;
        }
    }
}
