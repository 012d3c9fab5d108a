// A plain stand-in for AutoCAD's .NET API (DatabaseServices: entities and curves), written for this
// project. Curves are held as line and arc pieces so that lengths, points, offsets and intersections
// compute for real. No renderer.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum Intersect { OnBothOperands = 0, ExtendThis = 1, ExtendArgument = 2, ExtendBoth = 3 }

    public enum LineWeight
    {
        ByLineWeightDefault = -3, ByBlock = -2, ByLayer = -1, LineWeight050 = 50
    }

    /// <summary>A piece of a curve: a line or an arc over a parameter range.</summary>
    internal abstract partial class Piece
    {
        public double P0, P1;
        public abstract Point3d At(double p);
        public abstract double Length { get; }
        public abstract Vector3d Tangent(double p);
        public abstract double Closest(Point3d q, bool extend);
        public double LengthTo(double p) => Length * (p - P0) / (P1 - P0);
        public double ParamAtLength(double s) => P0 + (P1 - P0) * (Length == 0 ? 0 : s / Length);
        public abstract Piece Offset(double d, Vector3d normal);
        public abstract Piece Transformed(Matrix3d m);
    }

    internal sealed partial class LinePiece : Piece
    {
        public Point3d A, B;
        public LinePiece(Point3d a, Point3d b, double p0, double p1) { A = a; B = b; P0 = p0; P1 = p1; }
        public override Point3d At(double p) => A + (B - A) * ((p - P0) / (P1 - P0));
        public override double Length => A.DistanceTo(B);
        public override Vector3d Tangent(double p) => (B - A) / (P1 - P0);
        public override double Closest(Point3d q, bool extend)
        {
            var d = B - A; var l2 = d.LengthSqrd; if (l2 == 0) return P0;
            var t = (q - A).DotProduct(d) / l2; if (!extend) t = Math.Max(0, Math.Min(1, t));
            return P0 + (P1 - P0) * t;
        }
        public override Piece Offset(double dist, Vector3d normal)
        {
            var side = (B - A).CrossProduct(normal).GetNormal() * dist;
            return new LinePiece(A + side, B + side, P0, P1);
        }
        public override Piece Transformed(Matrix3d m) => new LinePiece(A.TransformBy(m), B.TransformBy(m), P0, P1);
    }

    internal sealed partial class ArcPiece : Piece
    {
        public Point3d C; public double R; public Vector3d N, Xr; public double A0, Sweep;
        public ArcPiece(Point3d c, double r, Vector3d n, Vector3d xref, double a0, double sweep, double p0, double p1)
        { C = c; R = r; N = n.GetNormal(); Xr = xref.GetNormal(); A0 = a0; Sweep = sweep; P0 = p0; P1 = p1; }
        private Vector3d Yr => N.CrossProduct(Xr).GetNormal();
        public double AngleAt(double p) => A0 + Sweep * (p - P0) / (P1 - P0);
        public Point3d AtAngle(double a) => C + Xr * (R * Math.Cos(a)) + Yr * (R * Math.Sin(a));
        public override Point3d At(double p) => AtAngle(AngleAt(p));
        public override double Length => Math.Abs(Sweep) * R;
        public override Vector3d Tangent(double p)
        {
            var a = AngleAt(p); var k = Sweep / (P1 - P0) * R;
            return (Xr * -Math.Sin(a) + Yr * Math.Cos(a)) * k;
        }
        public double AngleOf(Point3d q) { var v = q - C; return Math.Atan2(v.DotProduct(Yr), v.DotProduct(Xr)); }
        public bool OnArc(Point3d q, double tol) => Math.Abs(C.DistanceTo(q) - R) <= tol && InSweep(AngleOf(q), tol / Math.Max(R, 1e-12));
        public bool InSweep(double a, double tol)
        {
            if (Math.Abs(Sweep) >= 2 * Math.PI - 1e-12) return true;
            var rel = (a - A0) * Math.Sign(Sweep);
            rel = rel % (2 * Math.PI); if (rel < 0) rel += 2 * Math.PI;
            return rel <= Math.Abs(Sweep) + tol || rel >= 2 * Math.PI - tol;
        }
        public override double Closest(Point3d q, bool extend)
        {
            var a = AngleOf(q); var rel = (a - A0) * Math.Sign(Sweep);
            rel = rel % (2 * Math.PI); if (rel < 0) rel += 2 * Math.PI;
            if (rel <= Math.Abs(Sweep) || extend) return P0 + (P1 - P0) * rel / Math.Abs(Sweep);
            return At(P0).DistanceTo(q) <= At(P1).DistanceTo(q) ? P0 : P1;
        }
        public override Piece Offset(double dist, Vector3d normal)
        {
            // the right side of travel: outward for a counter-clockwise arc about the normal
            var ccw = Sweep * N.DotProduct(normal) > 0;
            var r = R + (ccw ? dist : -dist);
            return r <= 1e-12 ? null : new ArcPiece(C, r, N, Xr, A0, Sweep, P0, P1);
        }
        public override Piece Transformed(Matrix3d m)
        {
            var c = C.TransformBy(m); var s = At(P0).TransformBy(m); var e = At(P1).TransformBy(m);
            var n = N.TransformBy(m); var mirrored = m.Determinant < 0;
            var xr = (s - c).GetNormal(); var r = c.DistanceTo(s);
            return new ArcPiece(c, r, n.GetNormal(), xr, 0, Sweep * (mirrored ? 1 : 1), P0, P1);
        }
    }

    internal static partial class PieceMath
    {
        public static List<Point3d> Intersect(Piece a, bool extA, Piece b, bool extB)
        {
            var res = new List<Point3d>();
            const double tol = 1e-7;
            if (a is LinePiece la && b is LinePiece lb)
            {
                var p = CurveMath.LineLine(la.A, la.B - la.A, lb.A, lb.B - lb.A, out var s, out var t);
                if (p.HasValue && (extA || (s >= -tol && s <= 1 + tol)) && (extB || (t >= -tol && t <= 1 + tol))) res.Add(p.Value);
                return res;
            }
            if (a is ArcPiece && b is LinePiece) return Intersect(b, extB, a, extA);
            if (a is LinePiece l && b is ArcPiece c)
            {
                foreach (var s in CurveMath.LineCircle(l.A, l.B - l.A, c.C, c.R))
                {
                    if (!extA && (s < -tol || s > 1 + tol)) continue;
                    var p = l.A + (l.B - l.A) * s;
                    if (Math.Abs((p - c.C).DotProduct(c.N)) > 1e-6) continue;
                    if (extB || c.OnArc(p, 1e-6 * Math.Max(1, c.R))) res.Add(p);
                }
                return res;
            }
            if (a is ArcPiece c1 && b is ArcPiece c2)
                foreach (var p in CurveMath.CircleCircle(c1.C, c1.R, c2.C, c2.R, c1.N))
                    if ((extA || c1.OnArc(p, 1e-6 * Math.Max(1, c1.R))) && (extB || c2.OnArc(p, 1e-6 * Math.Max(1, c2.R)))) res.Add(p);
            return res;
        }

        /// <summary>An arc piece from a polyline bulge between two points.</summary>
        public static Piece FromBulge(Point3d a, Point3d b, double bulge, Vector3d normal, double p0, double p1)
        {
            if (Math.Abs(bulge) < 1e-12 || a.IsEqualTo(b)) return new LinePiece(a, b, p0, p1);
            var sweep = 4 * Math.Atan(bulge); var chord = a.DistanceTo(b);
            var r = chord / (2 * Math.Sin(Math.Abs(sweep) / 2));
            var mid = a + (b - a) * 0.5;
            var perp = normal.CrossProduct(b - a).GetNormal();
            var h = r * Math.Cos(Math.Abs(sweep) / 2);
            var c = mid + perp * (h * Math.Sign(bulge) * (Math.Abs(sweep) > Math.PI ? -1 : 1));
            var ap = new ArcPiece(c, r, normal, (a - c).GetNormal(), 0, sweep, p0, p1);
            return ap;
        }
    }

    public abstract partial class Entity : DBObject
    {
        internal ObjectId layerId;
        internal string layerName;
        internal ObjectId linetypeId;
        internal Color color = Color.FromColorIndex(ColorMethod.ByLayer, 256);

        public string Layer
        {
            get => layerId.obj is LayerTableRecord l ? l.Name : (layerName ?? "0");
            set
            {
                var d = db ?? HostApplicationServices.WorkingDatabase;
                var lt = (LayerTable)d.LayerTableId.obj;
                if (!lt.Has(value)) throw new Runtime.Exception(ErrorStatus.KeyNotFound, "layer " + value);
                layerId = lt[value]; layerName = value;
            }
        }
        public ObjectId LayerId { get => layerId; set { layerId = value; layerName = (value.obj as LayerTableRecord)?.Name; } }
        public Color Color { get => color; set => color = value ?? Color.FromColorIndex(ColorMethod.ByLayer, 256); }
        public int ColorIndex { get => color.ColorIndex; set => color = Color.FromColorIndex(value == 256 ? ColorMethod.ByLayer : value == 0 ? ColorMethod.ByBlock : ColorMethod.ByAci, (short)value); }
        public EntityColor EntityColor => color.EntityColor;
        public string Linetype
        {
            get => linetypeId.obj is LinetypeTableRecord l ? l.Name : "ByLayer";
            set
            {
                var d = db ?? HostApplicationServices.WorkingDatabase;
                var lt = (LinetypeTable)d.LinetypeTableId.obj;
                if (!lt.Has(value)) throw new Runtime.Exception(ErrorStatus.KeyNotFound, "linetype " + value);
                linetypeId = lt[value];
            }
        }
        public ObjectId LinetypeId { get => linetypeId; set => linetypeId = value; }
        public double LinetypeScale { get; set; } = 1;
        public LineWeight LineWeight { get; set; } = LineWeight.ByLayer;
        public bool Visible { get; set; } = true;
        public Transparency Transparency { get; set; }
        public string Material { get; set; } = "ByLayer";
        public ObjectId BlockId => ownerId;
        public string BlockName => (ownerId.obj as BlockTableRecord)?.Name ?? "";
        public bool IsPlanar => true;

        internal bool OnLockedLayer() => layerId.obj is LayerTableRecord l && l.IsLocked;
        internal virtual void OnAppended() { }

        public void SetDatabaseDefaults() => SetDatabaseDefaults(HostApplicationServices.WorkingDatabase);
        public void SetDatabaseDefaults(Database d)
        {
            if (d == null) return;
            layerId = d.Clayer; layerName = null; linetypeId = d.Celtype; color = d.Cecolor; LineWeight = d.Celweight; LinetypeScale = d.Celtscale;
            if (this is DBText t && t.textStyleId.IsNull) t.textStyleId = d.Textstyle;
            if (this is MText m && m.textStyleId.IsNull) m.textStyleId = d.Textstyle;
            if (this is Dimension dm && dm.dimStyleId.IsNull) dm.dimStyleId = d.Dimstyle;
        }
        public void SetPropertiesFrom(Entity e)
        {
            layerId = e.layerId; layerName = e.layerName; linetypeId = e.linetypeId; color = e.color; LineWeight = e.LineWeight;
            LinetypeScale = e.LinetypeScale; Visible = e.Visible; Transparency = e.Transparency;
        }

        /// <summary>The pieces this entity is drawn with (for curves, their path).</summary>
        internal virtual List<Piece> Pieces() => new List<Piece>();
        internal virtual IEnumerable<Point3d> ExtentPoints()
        {
            foreach (var p in Pieces())
            {
                if (p is ArcPiece a)
                {
                    yield return a.At(a.P0); yield return a.At(a.P1);
                    for (int k = 0; k < 4; k++) { var ang = k * Math.PI / 2; if (a.InSweep(ang, 1e-12)) yield return a.AtAngle(ang); }
                }
                else { yield return p.At(p.P0); yield return p.At(p.P1); }
            }
        }
        public virtual Extents3d GeometricExtents
        {
            get
            {
                var e = new Extents3d(); bool any = false;
                foreach (var p in ExtentPoints()) { e.AddPoint(p); any = true; }
                if (!any) throw new Runtime.Exception(ErrorStatus.InvalidExtents);
                return e;
            }
        }
        public Extents3d? Bounds { get { try { return GeometricExtents; } catch (Runtime.Exception) { return null; } } }

        public virtual void TransformBy(Matrix3d m) { }
        public virtual void Explode(DBObjectCollection result) { throw new Runtime.Exception(ErrorStatus.NotApplicable, "cannot explode " + GetType().Name); }

        public void IntersectWith(Entity other, Intersect mode, Point3dCollection points, IntPtr thisGsMarker, IntPtr otherGsMarker) => IntersectWith(other, mode, points, 0L, 0L);
        public void IntersectWith(Entity other, Intersect mode, Plane projectionPlane, Point3dCollection points, IntPtr thisGsMarker, IntPtr otherGsMarker) => IntersectWith(other, mode, points, 0L, 0L);
        public void IntersectWith(Entity other, Intersect mode, Plane projectionPlane, Point3dCollection points, long thisGsMarker, long otherGsMarker) => IntersectWith(other, mode, points, 0L, 0L);
        public void IntersectWith(Entity other, Intersect mode, Point3dCollection points, long thisGsMarker, long otherGsMarker)
        {
            bool extThis = mode == Intersect.ExtendThis || mode == Intersect.ExtendBoth;
            bool extOther = mode == Intersect.ExtendArgument || mode == Intersect.ExtendBoth;
            var pa = Pieces(); var pb = other.Pieces();
            for (int i = 0; i < pa.Count; i++)
                for (int j = 0; j < pb.Count; j++)
                    foreach (var p in PieceMath.Intersect(pa[i], extThis && Extendable(pa.Count, i), pb[j], extOther && other.Extendable(pb.Count, j)))
                        if (!points.Cast<Point3d>().Any(q => q.DistanceTo(p) < 1e-8)) points.Add(p);
        }
        /// <summary>Single lines and arcs extend fully; a polyline extends its end pieces.</summary>
        internal virtual bool Extendable(int count, int index) => count == 1 || index == 0 || index == count - 1;

        public void Highlight() { }
        public void Unhighlight() { }
        public void Draw() { }
        public void RecordGraphicsModified(bool setModified) { }
        public void List() { }
        public void GetGripPoints(Point3dCollection grips, IntegerCollection snapModes, IntegerCollection geometryIds)
        {
            foreach (var p in ExtentPoints()) grips.Add(p);
        }

        /// <summary>One line describing the entity for the host runner's listing.</summary>
        internal virtual string Describe() => DxfNames.Of(GetType()) + " layer=" + Layer;
        internal string Head() => DxfNames.Of(GetType()) + " layer=" + Layer + (color.IsByLayer ? "" : " color=" + color) +
            (xdata.Count == 0 ? "" : " xdata=" + string.Join("|", xdata.Select(t => t.TypeCode == 1001 ? Convert.ToString(t.Value) : t.TypeCode + ":" + (t.Value is double d ? Fmt.N(d) : Convert.ToString(t.Value, System.Globalization.CultureInfo.InvariantCulture)))));
    }

    public abstract partial class Curve : Entity
    {
        /// <summary>The curve's own normal; planar curves default to world Z.</summary>
        internal virtual Vector3d CurveNormal => Vector3d.ZAxis;
        public virtual Point3d StartPoint { get => GetPointAtParameter(StartParam); set => throw new Runtime.Exception(ErrorStatus.NotApplicable); }
        public virtual Point3d EndPoint { get => GetPointAtParameter(EndParam); set => throw new Runtime.Exception(ErrorStatus.NotApplicable); }
        public virtual double StartParam { get => Pieces().First().P0; set => throw new Runtime.Exception(ErrorStatus.NotApplicable); }
        public virtual double EndParam { get => Pieces().Last().P1; set => throw new Runtime.Exception(ErrorStatus.NotApplicable); }
        public virtual bool Closed { get => StartPoint.IsEqualTo(EndPoint); set { } }
        public virtual bool IsPeriodic => false;
        public virtual double Area => Math.Abs(SignedArea());
        internal double SignedArea()
        {
            // area of the closed path projected on the curve's plane (shoelace plus arc segments)
            var n = CurveNormal; var pl = new Plane(Point3d.Origin, n); double s = 0;
            foreach (var p in Pieces())
            {
                var a = p.At(p.P0).Convert2d(pl); var b = p.At(p.P1).Convert2d(pl);
                s += (a.X * b.Y - b.X * a.Y) / 2;
                if (p is ArcPiece ap) { var sw = ap.Sweep * Math.Sign(ap.N.DotProduct(n)); s += ap.R * ap.R * (sw - Math.Sin(sw)) / 2; }
            }
            return s;
        }

        private Piece PieceAt(double param, List<Piece> ps)
        {
            foreach (var p in ps) if (param <= p.P1 + 1e-12) return p;
            return ps.Last();
        }
        private void CheckParam(double param)
        {
            if (param < StartParam - 1e-9 || param > EndParam + 1e-9) throw new Runtime.Exception(ErrorStatus.InvalidInput, "parameter out of range");
        }
        public virtual Point3d GetPointAtParameter(double param) { CheckParam(param); return PieceAt(param, Pieces()).At(param); }
        public virtual double GetParameterAtPoint(Point3d p)
        {
            var ps = Pieces(); double best = 0, bd = double.MaxValue;
            foreach (var pc in ps) { var t = pc.Closest(p, false); var d = pc.At(t).DistanceTo(p); if (d < bd - 1e-12) { bd = d; best = t; } }
            if (bd > 1e-6 * Math.Max(1, p.GetAsVector().Length)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "point not on curve");
            return best;
        }
        public virtual double GetDistanceAtParameter(double param)
        {
            CheckParam(param); double s = 0;
            foreach (var p in Pieces()) { if (param >= p.P1) s += p.Length; else { s += p.LengthTo(Math.Max(param, p.P0)); break; } }
            return s;
        }
        public virtual double GetParameterAtDistance(double dist)
        {
            if (dist < -1e-9) throw new Runtime.Exception(ErrorStatus.InvalidInput, "distance out of range");
            double s = 0; var ps = Pieces();
            foreach (var p in ps) { if (dist <= s + p.Length + 1e-12) return p.ParamAtLength(dist - s); s += p.Length; }
            if (dist <= s + 1e-7) return ps.Last().P1;
            throw new Runtime.Exception(ErrorStatus.InvalidInput, "distance out of range");
        }
        public double GetDistAtPoint(Point3d p) => GetDistanceAtParameter(GetParameterAtPoint(p));
        public Point3d GetPointAtDist(double d) => GetPointAtParameter(GetParameterAtDistance(d));
        public Point3d GetClosestPointTo(Point3d p, bool extend)
        {
            var ps = Pieces(); Point3d best = p; double bd = double.MaxValue;
            for (int i = 0; i < ps.Count; i++)
            {
                var q = ps[i].At(ps[i].Closest(p, extend && Extendable(ps.Count, i) && !(this is Polyline)));
                var d = q.DistanceTo(p); if (d < bd) { bd = d; best = q; }
            }
            return best;
        }
        public Point3d GetClosestPointTo(Point3d p, Vector3d direction, bool extend)
        {
            // project along direction onto the curve's plane, then take the closest point
            var pl = new Plane(StartPoint, CurveNormal);
            var q = direction.IsZeroLength() || Math.Abs(direction.DotProduct(pl.Normal)) < 1e-12 ? p : pl.ClosestPointTo(p);
            return GetClosestPointTo(q, extend);
        }
        public Vector3d GetFirstDerivative(double param) { CheckParam(param); return PieceAt(param, Pieces()).Tangent(param); }
        public Vector3d GetFirstDerivative(Point3d p) => GetFirstDerivative(GetParameterAtPoint(p));
        /// <summary>Nil on a line; on an arc (or a polyline's arc segment) taken by its angle, as AutoCAD gives it: the
        /// vector from the point to the centre.</summary>
        public Vector3d GetSecondDerivative(double param) { CheckParam(param); return PieceAt(param, Pieces()) is ArcPiece a ? a.C - a.At(param) : new Vector3d(); }
        public Vector3d GetSecondDerivative(Point3d p) => GetSecondDerivative(GetParameterAtPoint(p));
        public Plane GetPlane() => new Plane(StartPoint, CurveNormal);

        public virtual DBObjectCollection GetOffsetCurves(double offsetDist)
        {
            var r = new DBObjectCollection();
            var c = OffsetCurve(offsetDist);
            if (c != null) { c.SetPropertiesFrom(this); r.Add(c); }
            return r;
        }
        internal virtual Curve OffsetCurve(double d) => throw new Runtime.Exception(ErrorStatus.NotImplementedYet, "offset of " + GetType().Name);

        public virtual DBObjectCollection GetSplitCurves(DoubleCollection parameters)
        {
            var ps = parameters.Cast<double>().Where(p => p > StartParam + 1e-9 && p < EndParam - 1e-9).Distinct().OrderBy(p => p).ToList();
            var r = new DBObjectCollection();
            if (Closed && this is Circle)
            {
                if (ps.Count == 0) return r;
                for (int i = 0; i < ps.Count; i++) { var a = ps[i]; var b = i + 1 < ps.Count ? ps[i + 1] : ps[0] + 2 * Math.PI; r.Add(SubCurve(a, b)); }
                return r;
            }
            var cuts = new List<double> { StartParam }; cuts.AddRange(ps); cuts.Add(EndParam);
            // a split at the start (or end) of a closed polyline cuts it there, so no piece wraps around
            bool atStart = parameters.Cast<double>().Any(p => p <= StartParam + 1e-9 || p >= EndParam - 1e-9);
            if (Closed && this is Polyline && ps.Count > 0 && !atStart)
            {
                // a closed polyline splits into pieces that wrap around its start
                for (int i = 0; i < ps.Count - 1; i++) r.Add(SubCurve(ps[i], ps[i + 1]));
                var tail = (Polyline)SubCurve(ps.Last(), EndParam); var head = (Polyline)SubCurve(StartParam, ps[0]);
                tail.JoinPolyline(head); r.Add(tail);
                return r;
            }
            for (int i = 0; i < cuts.Count - 1; i++) r.Add(SubCurve(cuts[i], cuts[i + 1]));
            return r;
        }
        public virtual DBObjectCollection GetSplitCurves(Point3dCollection points)
        {
            var d = new DoubleCollection();
            foreach (Point3d p in points) d.Add(GetParameterAtPoint(GetClosestPointTo(p, false)));
            return GetSplitCurves(d);
        }
        internal virtual Curve SubCurve(double a, double b) => throw new Runtime.Exception(ErrorStatus.NotImplementedYet, "split of " + GetType().Name);

        public virtual void ReverseCurve() => throw new Runtime.Exception(ErrorStatus.NotImplementedYet, "reverse of " + GetType().Name);
        public void Extend(double newParameter)
        {
            if (this is Line l)
            {
                if (newParameter < 0) l.StartPoint = l.StartPoint + (l.StartPoint - l.EndPoint).GetNormal() * -newParameter;
                else l.EndPoint = l.StartPoint + (l.EndPoint - l.StartPoint).GetNormal() * newParameter;
            }
            else if (this is Arc a) { if (newParameter < a.StartAngle) a.StartAngle = newParameter; else a.EndAngle = newParameter; }
        }
        public void Extend(bool extendStart, Point3d toPoint)
        {
            if (this is Line l) { if (extendStart) l.StartPoint = toPoint; else l.EndPoint = toPoint; }
            else if (this is Polyline pl) pl.SetPointAt(extendStart ? 0 : pl.NumberOfVertices - 1, new Point2d(toPoint.X, toPoint.Y));
            else if (this is Arc a) { var ang = (toPoint - a.Center).AngleOnPlane(new Plane(a.Center, a.Normal)); if (extendStart) a.StartAngle = ang; else a.EndAngle = ang; }
        }
        public Curve3d GetGeCurve() => GetGeCurve(Tolerance.Global);
        public virtual Curve3d GetGeCurve(Tolerance t)
        {
            var ps = Pieces();
            if (ps.Count == 1 && ps[0] is LinePiece lp) return new LineSegment3d(lp.A, lp.B);
            if (ps.Count == 1 && ps[0] is ArcPiece ap) return new CircularArc3d(ap.C, ap.N, ap.Xr, ap.R, ap.A0, ap.A0 + ap.Sweep);
            throw new Runtime.Exception(ErrorStatus.NotImplementedYet, "GetGeCurve of " + GetType().Name);
        }
        public static Curve CreateFromGeCurve(Curve3d c)
        {
            if (c is LineSegment3d ls) return new Line(ls.StartPoint, ls.EndPoint);
            if (c is CircularArc3d ca)
            {
                if (Math.Abs(ca.EndAngle - ca.StartAngle) >= 2 * Math.PI - 1e-12) return new Circle(ca.Center, ca.Normal, ca.Radius);
                var ang0 = (ca.StartPoint - ca.Center).AngleOnPlane(new Plane(ca.Center, ca.Normal));
                return new Arc(ca.Center, ca.Normal, ca.Radius, ang0, ang0 + ca.EndAngle - ca.StartAngle);
            }
            throw new Runtime.Exception(ErrorStatus.NotImplementedYet, "curve from " + c.GetType().Name);
        }
        public double GetLength() => GetDistanceAtParameter(EndParam);
        internal string LengthText() { try { return " length=" + Fmt.N(GetDistanceAtParameter(EndParam)); } catch (System.Exception) { return ""; } }
    }

    public partial class Line : Curve
    {
        public Line() { }
        public Line(Point3d start, Point3d end) { startPoint = start; endPoint = end; }
        private Point3d startPoint, endPoint;
        public override Point3d StartPoint { get => startPoint; set => startPoint = value; }
        public override Point3d EndPoint { get => endPoint; set => endPoint = value; }
        public Vector3d Delta => endPoint - startPoint;
        public double Length => startPoint.DistanceTo(endPoint);
        public double Angle { get { var a = Math.Atan2(Delta.Y, Delta.X); return a < 0 ? a + 2 * Math.PI : a; } }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Thickness { get; set; }
        public override bool Closed { get => false; set { } }
        internal override List<Piece> Pieces() => new List<Piece> { new LinePiece(startPoint, endPoint, 0, Math.Max(Length, 1e-300)) };
        public override double StartParam => 0;
        public override double EndParam => Length;
        public override void TransformBy(Matrix3d m) { startPoint = startPoint.TransformBy(m); endPoint = endPoint.TransformBy(m); Normal = Normal.TransformBy(m).GetNormal(); }
        internal override Curve OffsetCurve(double d)
        {
            var side = Delta.CrossProduct(Normal).GetNormal() * d;
            return new Line(startPoint + side, endPoint + side);
        }
        internal override Curve SubCurve(double a, double b) => new Line(GetPointAtParameter(a), GetPointAtParameter(b));
        public override void ReverseCurve() { var t = startPoint; startPoint = endPoint; endPoint = t; }
        public override void Explode(DBObjectCollection result) { throw new Runtime.Exception(ErrorStatus.NotApplicable); }
        internal override string Describe() => Head() + " from " + startPoint + " to " + endPoint + " length=" + Fmt.N(Length);
    }

    public partial class Arc : Curve
    {
        public Arc() { }
        public Arc(Point3d center, double radius, double startAngle, double endAngle) : this(center, Vector3d.ZAxis, radius, startAngle, endAngle) { }
        public Arc(Point3d center, Vector3d normal, double radius, double startAngle, double endAngle)
        { Center = center; Normal = normal.GetNormal(); Radius = radius; StartAngle = startAngle; EndAngle = endAngle; }
        public Point3d Center { get; set; }
        public double Radius { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Thickness { get; set; }
        private double sa, ea;
        public double StartAngle { get => sa; set => sa = Norm(value); }
        public double EndAngle { get => ea; set => ea = Norm(value); }
        private static double Norm(double a) { a %= 2 * Math.PI; return a < 0 ? a + 2 * Math.PI : a; }
        public double TotalAngle { get { var t = ea - sa; return t <= 0 ? t + 2 * Math.PI : t; } }
        public double Length => TotalAngle * Radius;
        internal override Vector3d CurveNormal => Normal;
        public override bool Closed { get => false; set { } }
        private Plane Pl => new Plane(Center, Normal);
        internal override List<Piece> Pieces() => new List<Piece> { new ArcPiece(Center, Radius, Normal, Pl.GetCoordinateSystem().Xaxis, sa, TotalAngle, sa, sa + TotalAngle) };
        public override double StartParam => sa;
        public override double EndParam => sa + TotalAngle;
        public override double GetParameterAtPoint(Point3d p)
        {
            var t = base.GetParameterAtPoint(p);
            return t;
        }
        public override void TransformBy(Matrix3d m)
        {
            var s = StartPoint.TransformBy(m); var e = EndPoint.TransformBy(m); var mid = GetPointAtParameter(sa + TotalAngle / 2).TransformBy(m);
            var c = Center.TransformBy(m); var n = Normal.TransformBy(m).GetNormal();
            if (m.Determinant < 0) { var t = s; s = e; e = t; }
            var cross = (mid - s).CrossProduct(e - mid);
            if (cross.DotProduct(n) < 0) n = n.Negate();
            Center = c; Normal = n; Radius = c.DistanceTo(s);
            var pl = Pl; StartAngle = (s - c).AngleOnPlane(pl); EndAngle = (e - c).AngleOnPlane(pl);
        }
        internal override Curve OffsetCurve(double d) { var r = Radius + d; return r <= 0 ? null : new Arc(Center, Normal, r, sa, ea); }
        internal override Curve SubCurve(double a, double b) => new Arc(Center, Normal, Radius, a, b);
        public override void ReverseCurve() { Normal = Normal.Negate(); var s = StartPoint; var e = EndPoint; var pl = Pl; StartAngle = (e - Center).AngleOnPlane(pl); EndAngle = (s - Center).AngleOnPlane(pl); }
        internal override string Describe() => Head() + " center=" + Center + " radius=" + Fmt.N(Radius) + " from " + StartPoint + " to " + EndPoint + " length=" + Fmt.N(Length);
    }

    public partial class Circle : Curve
    {
        public Circle() { }
        public Circle(Point3d center, Vector3d normal, double radius) { Center = center; Normal = normal.GetNormal(); Radius = radius; }
        public Point3d Center { get; set; }
        public double Radius { get; set; }
        public double Diameter { get => 2 * Radius; set => Radius = value / 2; }
        public double Circumference { get => 2 * Math.PI * Radius; set => Radius = value / (2 * Math.PI); }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Thickness { get; set; }
        internal override Vector3d CurveNormal => Normal;
        public override bool Closed { get => true; set { } }
        public override double Area => Math.PI * Radius * Radius;
        internal override List<Piece> Pieces() => new List<Piece> { new ArcPiece(Center, Radius, Normal, new Plane(Center, Normal).GetCoordinateSystem().Xaxis, 0, 2 * Math.PI, 0, 2 * Math.PI) };
        public override void TransformBy(Matrix3d m) { var p = Center + new Plane(Center, Normal).GetCoordinateSystem().Xaxis * Radius; Center = Center.TransformBy(m); Radius = Center.DistanceTo(p.TransformBy(m)); Normal = Normal.TransformBy(m).GetNormal(); }
        internal override Curve OffsetCurve(double d) { var r = Radius + d; return r <= 0 ? null : new Circle(Center, Normal, r); }
        internal override Curve SubCurve(double a, double b) => new Arc(Center, Normal, Radius, a, b);
        internal override bool Extendable(int count, int index) => false;
        internal override string Describe() => Head() + " center=" + Center + " radius=" + Fmt.N(Radius);
    }

    public enum SegmentType { Line = 0, Arc = 1, Coincident = 2, Point = 3, Empty = 4 }

    public partial class Polyline : Curve
    {
        internal struct Vx { public Point2d P; public double Bulge, Sw, Ew; }
        internal List<Vx> v = new List<Vx>();
        private bool closed;
        public Polyline() { }
        public Polyline(int vertices) { }
        public override bool Closed { get => closed; set => closed = value; }
        public double Elevation { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Thickness { get; set; }
        public double ConstantWidth
        {
            get => v.Count == 0 ? 0 : v[0].Sw;
            set { for (int i = 0; i < v.Count; i++) { var x = v[i]; x.Sw = x.Ew = value; v[i] = x; } }
        }
        public bool HasBulges => v.Any(x => x.Bulge != 0);
        public int NumberOfVertices => v.Count;
        public double Length => NumberOfSegments() == 0 ? 0 : Pieces().Sum(p => p.Length);
        internal override Vector3d CurveNormal => Normal;
        private Plane Pl => new Plane(Point3d.Origin + Normal * Elevation, Normal);
        private Point3d To3d(Point2d p) => Normal == Vector3d.ZAxis ? new Point3d(p.X, p.Y, Elevation) : new Plane(Point3d.Origin, Normal).EvaluatePoint(p) + Normal * Elevation;
        private Point2d To2d(Point3d p) => Normal == Vector3d.ZAxis ? new Point2d(p.X, p.Y) : p.Convert2d(new Plane(Point3d.Origin, Normal));
        private int NumberOfSegments() => v.Count < 2 ? 0 : closed ? v.Count : v.Count - 1;

        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth)
        { if (index < 0 || index > v.Count) throw new Runtime.Exception(ErrorStatus.InvalidIndex); v.Insert(index, new Vx { P = pt, Bulge = bulge, Sw = startWidth, Ew = endWidth }); }
        public void RemoveVertexAt(int index) { Check(index); v.RemoveAt(index); }
        public void Reset(bool reuse, int vertices) { if (!reuse) v.Clear(); else if (vertices < v.Count) v.RemoveRange(vertices, v.Count - vertices); }
        private void Check(int i) { if (i < 0 || i >= v.Count) throw new Runtime.Exception(ErrorStatus.InvalidIndex, "vertex index " + i); }
        public Point2d GetPoint2dAt(int i) { Check(i); return v[i].P; }
        public Point3d GetPoint3dAt(int i) { Check(i); return To3d(v[i].P); }
        public void SetPointAt(int i, Point2d p) { Check(i); var x = v[i]; x.P = p; v[i] = x; }
        public double GetBulgeAt(int i) { Check(i); return v[i].Bulge; }
        public void SetBulgeAt(int i, double b) { Check(i); var x = v[i]; x.Bulge = b; v[i] = x; }
        public void SetStartWidthAt(int i, double w) { Check(i); var x = v[i]; x.Sw = w; v[i] = x; }
        public void SetEndWidthAt(int i, double w) { Check(i); var x = v[i]; x.Ew = w; v[i] = x; }
        public SegmentType GetSegmentType(int i)
        {
            Check(i);
            if (i >= NumberOfSegments()) return SegmentType.Empty;
            var a = v[i].P; var b = v[(i + 1) % v.Count].P;
            if (a.IsEqualTo(b)) return SegmentType.Coincident;
            return v[i].Bulge == 0 ? SegmentType.Line : SegmentType.Arc;
        }
        public LineSegment3d GetLineSegmentAt(int i) { var p = Seg(i) as LinePiece; if (p == null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not a line segment"); return new LineSegment3d(p.A, p.B); }
        public LineSegment2d GetLineSegment2dAt(int i) { var s = GetLineSegmentAt(i); return new LineSegment2d(To2d(s.StartPoint), To2d(s.EndPoint)); }
        public CircularArc3d GetArcSegmentAt(int i)
        {
            var p = Seg(i) as ArcPiece; if (p == null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "not an arc segment");
            var n = p.Sweep < 0 ? p.N.Negate() : p.N; var s = p.At(p.P0);
            return new CircularArc3d(p.C, n, (s - p.C).GetNormal(), p.R, 0, Math.Abs(p.Sweep));
        }
        private Piece Seg(int i)
        {
            Check(i);
            if (i >= NumberOfSegments()) throw new Runtime.Exception(ErrorStatus.InvalidIndex, "segment index " + i);
            return PieceMath.FromBulge(To3d(v[i].P), To3d(v[(i + 1) % v.Count].P), v[i].Bulge, Normal, i, i + 1);
        }
        internal override List<Piece> Pieces()
        {
            var r = new List<Piece>();
            for (int i = 0; i < NumberOfSegments(); i++) r.Add(Seg(i));
            if (r.Count == 0 && v.Count == 1) r.Add(new LinePiece(To3d(v[0].P), To3d(v[0].P), 0, 1e-300));
            if (r.Count == 0) throw new Runtime.Exception(ErrorStatus.DegenerateGeometry, "polyline without vertices");
            return r;
        }
        public override double StartParam => 0;
        public override double EndParam => NumberOfSegments();
        public override Point3d StartPoint { get => GetPoint3dAt(0); set => SetPointAt(0, To2d(value)); }
        public override Point3d EndPoint { get => closed ? GetPoint3dAt(0) : GetPoint3dAt(v.Count - 1); set => SetPointAt(closed ? 0 : v.Count - 1, To2d(value)); }
        internal override bool Extendable(int count, int index) => !closed && (index == 0 || index == count - 1);
        public override double Area => closed || StartPoint.IsEqualTo(EndPoint) ? Math.Abs(SignedArea()) : Math.Abs(SignedAreaClosedChord());
        private double SignedAreaClosedChord()
        {
            var was = closed; closed = true; try { return SignedArea(); } finally { closed = was; }
        }
        public override void TransformBy(Matrix3d m)
        {
            var pts = v.Select(x => To3d(x.P).TransformBy(m)).ToList();
            var n = Normal.TransformBy(m).GetNormal();
            var flip = m.Determinant < 0;
            Normal = n;
            var pl = new Plane(Point3d.Origin, n);
            Elevation = pts.Count > 0 ? (pts[0] - Point3d.Origin).DotProduct(n) : Elevation;
            for (int i = 0; i < v.Count; i++) { var x = v[i]; x.P = n == Vector3d.ZAxis ? new Point2d(pts[i].X, pts[i].Y) : pts[i].Convert2d(pl); if (flip) x.Bulge = -x.Bulge; v[i] = x; }
            if (flip && n.IsEqualTo(Vector3d.ZAxis.Negate()))
            {
                // keep 2D polylines in the XY plane: flip the normal back and mirror the bulges once more
                Normal = Vector3d.ZAxis; Elevation = -Elevation;
                for (int i = 0; i < v.Count; i++) { var x = v[i]; x.P = new Point2d(pts[i].X, pts[i].Y); x.Bulge = -x.Bulge; v[i] = x; }
            }
        }
        internal override Curve OffsetCurve(double d)
        {
            var segs = new List<Piece>();
            for (int i = 0; i < NumberOfSegments(); i++) { var s = Seg(i); if (s is LinePiece lp && lp.Length == 0) continue; segs.Add(s.Offset(d, Normal)); }
            if (segs.Count == 0 || segs.Any(s => s == null)) return null;
            var pts = new List<Point3d>(); var bulges = new List<double>();
            int n = segs.Count;
            for (int i = 0; i < n; i++)
            {
                Point3d start = segs[i].At(segs[i].P0);
                if (i > 0 || closed)
                {
                    var prev = segs[(i - 1 + n) % n];
                    if (prev is LinePiece a && segs[i] is LinePiece b)
                    {
                        var x = CurveMath.LineLine(a.A, a.B - a.A, b.A, b.B - b.A, out _, out _);
                        if (x.HasValue) start = x.Value;
                    }
                }
                pts.Add(start);
                bulges.Add(segs[i] is ArcPiece ap ? Math.Tan(ap.Sweep / 4) : 0);
            }
            if (!closed) { pts.Add(segs[n - 1].At(segs[n - 1].P1)); bulges.Add(0); }
            var r = new Polyline { Normal = Normal, Closed = closed, Elevation = Elevation };
            for (int i = 0; i < pts.Count; i++) r.AddVertexAt(i, To2d(pts[i]), bulges[i], 0, 0);
            return r;
        }
        internal override Curve SubCurve(double a, double b)
        {
            var r = new Polyline { Normal = Normal, Elevation = Elevation };
            int i0 = (int)Math.Floor(a + 1e-12), i1 = (int)Math.Ceiling(b - 1e-12);
            var pts = new List<Point3d> { GetPointAtParameter(a) }; var bl = new List<double>();
            for (int i = i0; i < i1; i++)
            {
                var s0 = Math.Max(a, i); var s1 = Math.Min(b, i + 1);
                var bulge = v[i % v.Count].Bulge;
                if (bulge != 0) { var sweep = 4 * Math.Atan(bulge) * (s1 - s0); bulge = Math.Tan(sweep / 4); }
                bl.Add(bulge);
                pts.Add(GetPointAtParameter(s1));
            }
            bl.Add(0);
            for (int i = 0; i < pts.Count; i++) r.AddVertexAt(i, To2d(pts[i]), bl[i], 0, 0);
            return r;
        }
        internal void JoinPolyline(Polyline other)
        {
            // append other's vertices after the last one (they share the joint)
            var last = v.Count - 1;
            for (int i = 1; i < other.v.Count; i++) { v.Add(other.v[i]); }
            var x = v[last]; x.Bulge = other.v[0].Bulge; v[last] = x;
        }
        public void JoinEntity(Entity e)
        {
            if (e is Polyline p) { if (p.StartPoint.IsEqualTo(EndPoint)) JoinPolyline(p); else { var c = (Polyline)p.Clone(); c.ReverseCurve(); JoinPolyline(c); } }
            else if (e is Line l) AddVertexAt(v.Count, To2d(l.StartPoint.IsEqualTo(EndPoint) ? l.EndPoint : l.StartPoint), 0, 0, 0);
        }
        public void JoinEntities(Entity[] es) { foreach (var e in es) JoinEntity(e); }
        public override void ReverseCurve()
        {
            // the same path run backwards: a closed polyline keeps its first vertex; each segment keeps its arc (bulge negated)
            var n = v.Count; if (n < 2) return;
            var r = new List<Vx>();
            for (int k = 0; k < n; k++)
            {
                var x = v[closed ? (n - k) % n : n - 1 - k];
                int seg = closed ? (n - k - 1) % n : n - 2 - k;
                x.Bulge = seg >= 0 ? -v[seg].Bulge : 0;
                x.Sw = seg >= 0 ? v[seg].Ew : 0; x.Ew = seg >= 0 ? v[seg].Sw : 0;
                r.Add(x);
            }
            v = r;
        }
        public override void Explode(DBObjectCollection result)
        {
            foreach (var p in Pieces())
            {
                Entity e;
                if (p is ArcPiece a)
                {
                    var n = a.Sweep < 0 ? a.N.Negate() : a.N; var pl = new Plane(a.C, n);
                    var s = (a.At(a.P0) - a.C).AngleOnPlane(pl); e = new Arc(a.C, n, a.R, s, s + Math.Abs(a.Sweep));
                }
                else { var l = (LinePiece)p; e = new Line(l.A, l.B); }
                e.SetPropertiesFrom(this); result.Add(e);
            }
        }
        public void ConvertFrom(Entity e, bool transferId) { }
        internal override string Describe()
        {
            var pts = string.Join(" ", v.Select(x => To3d(x.P).ToString() + (x.Bulge != 0 ? "b" + Fmt.N(x.Bulge) : "")));
            return Head() + (closed ? " closed" : "") + " vertices=" + pts + LengthText() + (closed ? " area=" + Fmt.N(Area) : "");
        }
    }

    public enum Poly2dType { SimplePoly = 0 }
    public enum Poly3dType { SimplePoly = 0 }

    /// <summary>A 3D polyline; its vertices are objects owned by it, put in the database when it is enumerated.</summary>
    public partial class Polyline3d : Curve, System.Collections.IEnumerable, IOwner
    {
        internal List<PolylineVertex3d> verts = new List<PolylineVertex3d>();
        private bool closed;
        public Polyline3d() { }
        public Polyline3d(Poly3dType type, Point3dCollection vertices, bool closed) { foreach (Point3d p in vertices) verts.Add(new PolylineVertex3d(p)); this.closed = closed; PolyType = type; }
        private List<Point3d> pts => verts.Where(v => !v.erased).Select(v => v.Position).ToList();
        public Poly3dType PolyType { get; set; }
        public override bool Closed { get => closed; set => closed = value; }
        public double Length => Pieces().Sum(p => p.Length);
        internal override List<Piece> Pieces()
        {
            var ps = pts; var r = new List<Piece>(); int n = ps.Count < 2 ? 0 : closed ? ps.Count : ps.Count - 1;
            for (int i = 0; i < n; i++) r.Add(new LinePiece(ps[i], ps[(i + 1) % ps.Count], i, i + 1));
            if (r.Count == 0) throw new Runtime.Exception(ErrorStatus.DegenerateGeometry);
            return r;
        }
        public ObjectId AppendVertex(PolylineVertex3d vx) { verts.Add(vx); return db == null ? ObjectId.Null : db.AddObject(vx, ObjectId); }
        public System.Collections.IEnumerator GetEnumerator()
        {
            foreach (var v in verts.ToList()) { if (db != null && v.db == null) db.AddObject(v, ObjectId); if (!v.erased) yield return v.ObjectId; }
        }
        void IOwner.Release(DBObject o) => verts.Remove(o as PolylineVertex3d);
        void IOwner.Replace(DBObject old, DBObject now) { var i = verts.IndexOf(old as PolylineVertex3d); if (i >= 0) verts[i] = (PolylineVertex3d)now; }
        public override void TransformBy(Matrix3d m) { foreach (var v in verts) v.Position = v.Position.TransformBy(m); }
        internal override Curve SubCurve(double a, double b)
        {
            var ps = pts; var c = new Point3dCollection { GetPointAtParameter(a) };
            for (int i = (int)Math.Floor(a) + 1; i < b; i++) c.Add(ps[i % ps.Count]);
            c.Add(GetPointAtParameter(b));
            return new Polyline3d(PolyType, c, false);
        }
        public override void ReverseCurve() => verts.Reverse();
        public override void Explode(DBObjectCollection result) { foreach (LinePiece p in Pieces()) { var l = new Line(p.A, p.B); l.SetPropertiesFrom(this); result.Add(l); } }
        public override object Clone() { var c = (Polyline3d)base.Clone(); c.verts = verts.Where(v => !v.erased).Select(v => new PolylineVertex3d(v.Position)).ToList(); return c; }
        internal override string Describe() => Head() + (closed ? " closed" : "") + " vertices=" + string.Join(" ", pts) + LengthText();
    }

    public partial class PolylineVertex3d : Entity
    {
        public PolylineVertex3d() { }
        public PolylineVertex3d(Point3d p) { Position = p; }
        public Point3d Position { get; set; }
        internal override IEnumerable<Point3d> ExtentPoints() { yield return Position; }
        public override void TransformBy(Matrix3d m) { Position = Position.TransformBy(m); }
    }

    public partial class Vertex2d : Entity
    {
        public Vertex2d() { }
        public Vertex2d(Point3d position, double bulge, double startWidth, double endWidth, double tangent) { Position = position; Bulge = bulge; StartWidth = startWidth; EndWidth = endWidth; Tangent = tangent; }
        public Point3d Position { get; set; }
        public double Bulge { get; set; }
        public double StartWidth { get; set; }
        public double EndWidth { get; set; }
        public double Tangent { get; set; }
        internal override IEnumerable<Point3d> ExtentPoints() { yield return Position; }
        public override void TransformBy(Matrix3d m) { Position = Position.TransformBy(m); }
    }

    /// <summary>An old-style 2D polyline; its vertices are objects owned by it, put in the database when it is enumerated.</summary>
    public partial class Polyline2d : Curve, System.Collections.IEnumerable, IOwner
    {
        internal List<Vertex2d> verts = new List<Vertex2d>();
        private bool closed;
        public Polyline2d() { }
        public Polyline2d(Poly2dType type, Point3dCollection vertices, double elevation, bool closed, double startWidth, double endWidth, DoubleCollection bulges)
        {
            for (int i = 0; i < vertices.Count; i++) verts.Add(new Vertex2d(vertices[i], bulges != null && i < bulges.Count ? bulges[i] : 0, startWidth, endWidth, 0));
            Elevation = elevation; this.closed = closed; PolyType = type;
        }
        public Poly2dType PolyType { get; set; }
        public override bool Closed { get => closed; set => closed = value; }
        public double Elevation { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Thickness { get; set; }
        public double ConstantWidth { get; set; }
        public double Length => Pieces().Sum(p => p.Length);
        internal override Vector3d CurveNormal => Normal;
        private List<Vertex2d> Live => verts.Where(v => !v.erased).ToList();
        internal override List<Piece> Pieces()
        {
            var vs = Live; var r = new List<Piece>(); int n = vs.Count < 2 ? 0 : closed ? vs.Count : vs.Count - 1;
            for (int i = 0; i < n; i++) r.Add(PieceMath.FromBulge(vs[i].Position, vs[(i + 1) % vs.Count].Position, vs[i].Bulge, Normal, i, i + 1));
            if (r.Count == 0) throw new Runtime.Exception(ErrorStatus.DegenerateGeometry);
            return r;
        }
        public ObjectId AppendVertex(Vertex2d vx) { verts.Add(vx); return db == null ? ObjectId.Null : db.AddObject(vx, ObjectId); }
        public System.Collections.IEnumerator GetEnumerator()
        {
            foreach (var v in verts.ToList()) { if (db != null && v.db == null) db.AddObject(v, ObjectId); if (!v.erased) yield return v.ObjectId; }
        }
        void IOwner.Release(DBObject o) => verts.Remove(o as Vertex2d);
        void IOwner.Replace(DBObject old, DBObject now) { var i = verts.IndexOf(old as Vertex2d); if (i >= 0) verts[i] = (Vertex2d)now; }
        public override void TransformBy(Matrix3d m) { foreach (var v in verts) v.Position = v.Position.TransformBy(m); Normal = Normal.TransformBy(m).GetNormal(); }
        public override object Clone() { var c = (Polyline2d)base.Clone(); c.verts = Live.Select(v => new Vertex2d(v.Position, v.Bulge, v.StartWidth, v.EndWidth, v.Tangent)).ToList(); return c; }
        public override void Explode(DBObjectCollection result)
        {
            var pl = new Polyline { Closed = closed, Normal = Normal, Elevation = Elevation }; int i = 0;
            foreach (var v in Live) pl.AddVertexAt(i++, new Point2d(v.Position.X, v.Position.Y), v.Bulge, v.StartWidth, v.EndWidth);
            pl.Explode(result);
        }
        internal override string Describe() => Head() + (closed ? " closed" : "") + " vertices=" + string.Join(" ", Live.Select(v => v.Position.ToString() + (v.Bulge != 0 ? "b" + Fmt.N(v.Bulge) : ""))) + LengthText();
    }

    public partial class Ellipse : Curve
    {
        public Ellipse() { }
        public Ellipse(Point3d center, Vector3d unitNormal, Vector3d majorAxis, double radiusRatio, double startAngle, double endAngle)
        { Center = center; Normal = unitNormal.GetNormal(); MajorAxis = majorAxis; RadiusRatio = radiusRatio; StartAngle = startAngle; EndAngle = endAngle; }
        public void Set(Point3d center, Vector3d unitNormal, Vector3d majorAxis, double radiusRatio, double startAngle, double endAngle)
        { Center = center; Normal = unitNormal.GetNormal(); MajorAxis = majorAxis; RadiusRatio = radiusRatio; StartAngle = startAngle; EndAngle = endAngle; }
        public Point3d Center { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public Vector3d MajorAxis { get; set; } = Vector3d.XAxis;
        public Vector3d MinorAxis => Normal.CrossProduct(MajorAxis) * RadiusRatio;
        public double MajorRadius => MajorAxis.Length;
        public double MinorRadius => MajorAxis.Length * RadiusRatio;
        public double RadiusRatio { get; set; } = 1;
        public double StartAngle { get; set; }
        public double EndAngle { get; set; } = 2 * Math.PI;
        internal override Vector3d CurveNormal => Normal;
        public override double StartParam { get => StartAngle; set => StartAngle = value; }
        public override double EndParam { get => StartAngle + Sweep; set => EndAngle = value; }
        private double Sweep { get { var s = EndAngle - StartAngle; return s <= 1e-12 ? s + 2 * Math.PI : s; } }
        public override bool Closed { get => Math.Abs(Sweep - 2 * Math.PI) < 1e-9; set { } }
        public override double Area => Closed ? Math.PI * MajorRadius * MinorRadius : base.Area;
        internal override List<Piece> Pieces()
        {
            // sampled into short lines; the parameter is the eccentric angle
            var r = new List<Piece>(); int n = 128; var s = Sweep;
            for (int i = 0; i < n; i++)
            {
                double a0 = StartAngle + s * i / n, a1 = StartAngle + s * (i + 1) / n;
                r.Add(new LinePiece(At(a0), At(a1), a0, a1));
            }
            return r;
        }
        private Point3d At(double a) => Center + MajorAxis * Math.Cos(a) + MinorAxis * Math.Sin(a);
        public override void TransformBy(Matrix3d m) { var c = Center.TransformBy(m); MajorAxis = MajorAxis.TransformBy(m); Normal = Normal.TransformBy(m).GetNormal(); Center = c; }
        internal override string Describe() => Head() + " center=" + Center + " major=" + MajorAxis + " ratio=" + Fmt.N(RadiusRatio);
    }

    /// <summary>A spline kept as its fit or control points, drawn through them as a polyline.</summary>
    public partial class Spline : Curve
    {
        internal List<Point3d> fit = new List<Point3d>();
        public Spline() { }
        public Spline(Point3dCollection fitPoints, int order, double fitTolerance) { foreach (Point3d p in fitPoints) fit.Add(p); Degree = order - 1; }
        public Spline(Point3dCollection fitPoints, Vector3d startTangent, Vector3d endTangent, int order, double fitTolerance) : this(fitPoints, order, fitTolerance) { }
        public Spline(int degree, bool rational, bool closed, bool periodic, Point3dCollection controlPoints, DoubleCollection knots, DoubleCollection weights, double controlPointTolerance, double knotTolerance)
        { foreach (Point3d p in controlPoints) fit.Add(p); Degree = degree; }
        public int Degree { get; set; } = 3;
        public int NumFitPoints => fit.Count;
        public int NumControlPoints => fit.Count;
        public Point3d GetFitPointAt(int i) => fit[i];
        internal override List<Piece> Pieces()
        {
            var r = new List<Piece>();
            for (int i = 0; i + 1 < fit.Count; i++) r.Add(new LinePiece(fit[i], fit[i + 1], i, i + 1));
            if (r.Count == 0) throw new Runtime.Exception(ErrorStatus.DegenerateGeometry);
            return r;
        }
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < fit.Count; i++) fit[i] = fit[i].TransformBy(m); }
        public Curve ToPolyline() { var p = new Polyline(); for (int i = 0; i < fit.Count; i++) p.AddVertexAt(i, new Point2d(fit[i].X, fit[i].Y), 0, 0, 0); return p; }
        internal override string Describe() => Head() + " points=" + string.Join(" ", fit) + LengthText();
    }

    public partial class Xline : Curve
    {
        public Point3d BasePoint { get; set; }
        public Vector3d UnitDir { get; set; } = Vector3d.XAxis;
        internal override List<Piece> Pieces() => new List<Piece> { new LinePiece(BasePoint, BasePoint + UnitDir, 0, 1) };
        internal override bool Extendable(int count, int index) => true;
        public override void TransformBy(Matrix3d m) { BasePoint = BasePoint.TransformBy(m); UnitDir = UnitDir.TransformBy(m).GetNormal(); }
        internal override string Describe() => Head() + " base=" + BasePoint + " dir=" + UnitDir;
    }

    public partial class Ray : Xline { }

    public partial class DBPoint : Entity
    {
        public DBPoint() { }
        public DBPoint(Point3d p) { Position = p; }
        public Point3d Position { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        internal override IEnumerable<Point3d> ExtentPoints() { yield return Position; }
        public override void TransformBy(Matrix3d m) { Position = Position.TransformBy(m); }
        internal override string Describe() => Head() + " at " + Position;
    }

    /// <summary>A 2D solid (filled triangle or quad).</summary>
    public partial class Solid : Entity
    {
        private readonly Point3d[] p = new Point3d[4];
        public Solid() { }
        public Solid(Point3d a, Point3d b, Point3d c) { p[0] = a; p[1] = b; p[2] = c; p[3] = c; }
        public Solid(Point3d a, Point3d b, Point3d c, Point3d d) { p[0] = a; p[1] = b; p[2] = c; p[3] = d; }
        public Point3d GetPointAt(short i) => p[i];
        public void SetPointAt(short i, Point3d v) => p[i] = v;
        internal override IEnumerable<Point3d> ExtentPoints() => p;
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < 4; i++) p[i] = p[i].TransformBy(m); }
        internal override string Describe() => Head() + " points=" + string.Join(" ", p);
    }
}
