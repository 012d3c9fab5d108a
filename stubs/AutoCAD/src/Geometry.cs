// A plain stand-in for AutoCAD's .NET API (Geometry), written for this project: points, vectors,
// matrices and simple curves that compute for real. Not the maker's code.
using System;
using System.Collections.Generic;

namespace Autodesk.AutoCAD.Geometry
{
    public partial struct Tolerance
    {
        public Tolerance(double equalVector, double equalPoint) { EqualVector = equalVector; EqualPoint = equalPoint; }
        public double EqualVector { get; }
        public double EqualPoint { get; }
        public static Tolerance Global { get; set; } = new Tolerance(1e-10, 1e-10);
    }

    public partial struct Point2d
    {
        public Point2d(double x, double y) { X = x; Y = y; }
        public Point2d(double[] xy) { X = xy[0]; Y = xy[1]; }
        public double X { get; }
        public double Y { get; }
        public double this[int i] => i == 0 ? X : Y;
        public static Point2d Origin => new Point2d(0, 0);
        public double DistanceTo(Point2d p) => Math.Sqrt((X - p.X) * (X - p.X) + (Y - p.Y) * (Y - p.Y));
        public double GetDistanceTo(Point2d p) => DistanceTo(p);
        public Vector2d GetVectorTo(Point2d p) => new Vector2d(p.X - X, p.Y - Y);
        public Vector2d GetAsVector() => new Vector2d(X, Y);
        public Point2d Add(Vector2d v) => new Point2d(X + v.X, Y + v.Y);
        public Point2d Subtract(Vector2d v) => new Point2d(X - v.X, Y - v.Y);
        public Point2d MultiplyBy(double f) => new Point2d(X * f, Y * f);
        public Point2d DivideBy(double f) => new Point2d(X / f, Y / f);
        public Point2d RotateBy(double a, Point2d c) { var v = GetVectorTo(c).Negate().RotateBy(a); return c + v; }
        public Point2d Mirror(Line2d l) { var p = l.GetClosestPointTo(this).Point; return new Point2d(2 * p.X - X, 2 * p.Y - Y); }
        public Point2d TransformBy(Matrix2d m) => m.Apply(this);
        public bool IsEqualTo(Point2d p) => IsEqualTo(p, Tolerance.Global);
        public bool IsEqualTo(Point2d p, Tolerance t) => DistanceTo(p) <= t.EqualPoint;
        public double[] ToArray() => new[] { X, Y };
        public static Point2d operator +(Point2d p, Vector2d v) => p.Add(v);
        public static Point2d operator -(Point2d p, Vector2d v) => p.Subtract(v);
        public static Vector2d operator -(Point2d a, Point2d b) => new Vector2d(a.X - b.X, a.Y - b.Y);
        public static Point2d operator *(double f, Point2d p) => p.MultiplyBy(f);
        public static Point2d operator *(Point2d p, double f) => p.MultiplyBy(f);
        public static Point2d operator /(Point2d p, double f) => p.DivideBy(f);
        public static bool operator ==(Point2d a, Point2d b) => a.X == b.X && a.Y == b.Y;
        public static bool operator !=(Point2d a, Point2d b) => !(a == b);
        public override bool Equals(object o) => o is Point2d p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 7);
        public override string ToString() => "(" + Fmt.N(X) + "," + Fmt.N(Y) + ")";
        public string ToString(IFormatProvider f) => ToString();
        public string ToString(string format, IFormatProvider f) => "(" + X.ToString(format, f) + "," + Y.ToString(format, f) + ")";
    }

    public partial struct Point3d
    {
        public Point3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public Point3d(double[] xyz) { X = xyz[0]; Y = xyz[1]; Z = xyz.Length > 2 ? xyz[2] : 0; }
        public Point3d(Plane plane, Point2d p) { var q = plane.EvaluatePoint(p); X = q.X; Y = q.Y; Z = q.Z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
        public static Point3d Origin => new Point3d(0, 0, 0);
        public double DistanceTo(Point3d p) => (p - this).Length;
        public Vector3d GetVectorTo(Point3d p) => new Vector3d(p.X - X, p.Y - Y, p.Z - Z);
        public Vector3d GetAsVector() => new Vector3d(X, Y, Z);
        public Point3d Add(Vector3d v) => new Point3d(X + v.X, Y + v.Y, Z + v.Z);
        public Point3d Subtract(Vector3d v) => new Point3d(X - v.X, Y - v.Y, Z - v.Z);
        public Point3d MultiplyBy(double f) => new Point3d(X * f, Y * f, Z * f);
        public Point3d DivideBy(double f) => new Point3d(X / f, Y / f, Z / f);
        public Point3d TransformBy(Matrix3d m) => m.Apply(this);
        public Point3d RotateBy(double a, Vector3d axis, Point3d c) => TransformBy(Matrix3d.Rotation(a, axis, c));
        public Point3d Mirror(Plane p) => TransformBy(Matrix3d.Mirroring(p));
        public Point3d Project(Plane p, Vector3d dir) => p.ProjectAlong(this, dir);
        public Point2d Convert2d(Plane p) => p.ToPlane(this);
        public bool IsEqualTo(Point3d p) => IsEqualTo(p, Tolerance.Global);
        public bool IsEqualTo(Point3d p, Tolerance t) => DistanceTo(p) <= t.EqualPoint;
        public double[] ToArray() => new[] { X, Y, Z };
        public static Point3d operator +(Point3d p, Vector3d v) => p.Add(v);
        public static Point3d operator -(Point3d p, Vector3d v) => p.Subtract(v);
        public static Vector3d operator -(Point3d a, Point3d b) => new Vector3d(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static Point3d operator *(double f, Point3d p) => p.MultiplyBy(f);
        public static Point3d operator *(Point3d p, double f) => p.MultiplyBy(f);
        public static Point3d operator *(Matrix3d m, Point3d p) => p.TransformBy(m);
        public static Point3d operator /(Point3d p, double f) => p.DivideBy(f);
        public static bool operator ==(Point3d a, Point3d b) => a.X == b.X && a.Y == b.Y && a.Z == b.Z;
        public static bool operator !=(Point3d a, Point3d b) => !(a == b);
        public override bool Equals(object o) => o is Point3d p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 7) ^ (Z.GetHashCode() * 13);
        public override string ToString() => "(" + Fmt.N(X) + "," + Fmt.N(Y) + "," + Fmt.N(Z) + ")";
        public string ToString(IFormatProvider f) => ToString();
        public string ToString(string format, IFormatProvider f) => "(" + X.ToString(format, f) + "," + Y.ToString(format, f) + "," + Z.ToString(format, f) + ")";
    }

    public partial struct Vector2d
    {
        public Vector2d(double x, double y) { X = x; Y = y; }
        public Vector2d(double[] xy) { X = xy[0]; Y = xy[1]; }
        public double X { get; }
        public double Y { get; }
        public double this[int i] => i == 0 ? X : Y;
        public static Vector2d XAxis => new Vector2d(1, 0);
        public static Vector2d YAxis => new Vector2d(0, 1);
        public double Length => Math.Sqrt(X * X + Y * Y);
        public double LengthSqrd => X * X + Y * Y;
        public double Angle { get { var a = Math.Atan2(Y, X); return a < 0 ? a + 2 * Math.PI : a; } }
        public Vector2d GetNormal() { var l = Length; return l == 0 ? this : new Vector2d(X / l, Y / l); }
        public Vector2d GetNormal(Tolerance t) => GetNormal();
        public Vector2d Negate() => new Vector2d(-X, -Y);
        public Vector2d MultiplyBy(double f) => new Vector2d(X * f, Y * f);
        public Vector2d DivideBy(double f) => new Vector2d(X / f, Y / f);
        public Vector2d Add(Vector2d v) => new Vector2d(X + v.X, Y + v.Y);
        public Vector2d Subtract(Vector2d v) => new Vector2d(X - v.X, Y - v.Y);
        public double DotProduct(Vector2d v) => X * v.X + Y * v.Y;
        public Vector2d RotateBy(double a) => new Vector2d(X * Math.Cos(a) - Y * Math.Sin(a), X * Math.Sin(a) + Y * Math.Cos(a));
        public Vector2d TransformBy(Matrix2d m) => m.Apply(this);
        public double GetAngleTo(Vector2d v) { var c = DotProduct(v) / (Length * v.Length); return Math.Acos(Math.Max(-1, Math.Min(1, c))); }
        public bool IsParallelTo(Vector2d v) => IsParallelTo(v, Tolerance.Global);
        public bool IsParallelTo(Vector2d v, Tolerance t) => Math.Abs(GetNormal().X * v.GetNormal().Y - GetNormal().Y * v.GetNormal().X) <= Math.Max(t.EqualVector, 1e-9);
        public bool IsPerpendicularTo(Vector2d v) => Math.Abs(GetNormal().DotProduct(v.GetNormal())) <= 1e-9;
        public bool IsCodirectionalTo(Vector2d v) => IsParallelTo(v) && DotProduct(v) > 0;
        public bool IsZeroLength() => Length <= Tolerance.Global.EqualVector;
        public bool IsEqualTo(Vector2d v) => (this - v).Length <= Tolerance.Global.EqualVector;
        public bool IsEqualTo(Vector2d v, Tolerance t) => (this - v).Length <= t.EqualVector;
        public double[] ToArray() => new[] { X, Y };
        public static Vector2d operator +(Vector2d a, Vector2d b) => a.Add(b);
        public static Vector2d operator -(Vector2d a, Vector2d b) => a.Subtract(b);
        public static Vector2d operator -(Vector2d a) => a.Negate();
        public static Vector2d operator *(double f, Vector2d v) => v.MultiplyBy(f);
        public static Vector2d operator *(Vector2d v, double f) => v.MultiplyBy(f);
        public static Vector2d operator /(Vector2d v, double f) => v.DivideBy(f);
        public static bool operator ==(Vector2d a, Vector2d b) => a.X == b.X && a.Y == b.Y;
        public static bool operator !=(Vector2d a, Vector2d b) => !(a == b);
        public override bool Equals(object o) => o is Vector2d p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 7);
        public override string ToString() => "(" + Fmt.N(X) + "," + Fmt.N(Y) + ")";
    }

    public partial struct Vector3d
    {
        public Vector3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public Vector3d(double[] xyz) { X = xyz[0]; Y = xyz[1]; Z = xyz.Length > 2 ? xyz[2] : 0; }
        public Vector3d(Plane plane, Vector2d v) { var q = plane.XAxisOf * v.X + plane.YAxisOf * v.Y; X = q.X; Y = q.Y; Z = q.Z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public double this[int i] => i == 0 ? X : i == 1 ? Y : Z;
        public static Vector3d XAxis => new Vector3d(1, 0, 0);
        public static Vector3d YAxis => new Vector3d(0, 1, 0);
        public static Vector3d ZAxis => new Vector3d(0, 0, 1);
        public double Length => Math.Sqrt(X * X + Y * Y + Z * Z);
        public double LengthSqrd => X * X + Y * Y + Z * Z;
        public Vector3d GetNormal() { var l = Length; return l == 0 ? this : new Vector3d(X / l, Y / l, Z / l); }
        public Vector3d GetNormal(Tolerance t) => GetNormal();
        public Vector3d Negate() => new Vector3d(-X, -Y, -Z);
        public Vector3d MultiplyBy(double f) => new Vector3d(X * f, Y * f, Z * f);
        public Vector3d DivideBy(double f) => new Vector3d(X / f, Y / f, Z / f);
        public Vector3d Add(Vector3d v) => new Vector3d(X + v.X, Y + v.Y, Z + v.Z);
        public Vector3d Subtract(Vector3d v) => new Vector3d(X - v.X, Y - v.Y, Z - v.Z);
        public double DotProduct(Vector3d v) => X * v.X + Y * v.Y + Z * v.Z;
        public Vector3d CrossProduct(Vector3d v) => new Vector3d(Y * v.Z - Z * v.Y, Z * v.X - X * v.Z, X * v.Y - Y * v.X);
        public Vector3d TransformBy(Matrix3d m) => m.Apply(this);
        public Vector3d RotateBy(double a, Vector3d axis) => TransformBy(Matrix3d.Rotation(a, axis, Point3d.Origin));
        public Vector3d Mirror(Vector3d normalToPlane) { var n = normalToPlane.GetNormal(); return this - n * (2 * DotProduct(n)); }
        public double GetAngleTo(Vector3d v) { var l = Length * v.Length; if (l == 0) return 0; var c = DotProduct(v) / l; return Math.Acos(Math.Max(-1, Math.Min(1, c))); }
        public double GetAngleTo(Vector3d v, Vector3d reference)
        {
            var a = GetAngleTo(v);
            return CrossProduct(v).DotProduct(reference) < 0 ? 2 * Math.PI - a : a;
        }
        public double AngleOnPlane(Plane p)
        {
            var v = Convert2d(p);
            return v.Angle;
        }
        public Vector2d Convert2d(Plane p) => new Vector2d(DotProduct(p.XAxisOf), DotProduct(p.YAxisOf));
        public bool IsParallelTo(Vector3d v) => IsParallelTo(v, Tolerance.Global);
        public bool IsParallelTo(Vector3d v, Tolerance t) => GetNormal().CrossProduct(v.GetNormal()).Length <= Math.Max(t.EqualVector, 1e-9);
        public bool IsPerpendicularTo(Vector3d v) => Math.Abs(GetNormal().DotProduct(v.GetNormal())) <= 1e-9;
        public bool IsPerpendicularTo(Vector3d v, Tolerance t) => Math.Abs(GetNormal().DotProduct(v.GetNormal())) <= Math.Max(t.EqualVector, 1e-9);
        public bool IsCodirectionalTo(Vector3d v) => IsParallelTo(v) && DotProduct(v) > 0;
        public bool IsCodirectionalTo(Vector3d v, Tolerance t) => IsParallelTo(v, t) && DotProduct(v) > 0;
        public bool IsZeroLength() => Length <= Tolerance.Global.EqualVector;
        public bool IsZeroLength(Tolerance t) => Length <= t.EqualVector;
        public bool IsEqualTo(Vector3d v) => (this - v).Length <= Tolerance.Global.EqualVector;
        public bool IsEqualTo(Vector3d v, Tolerance t) => (this - v).Length <= t.EqualVector;
        public double[] ToArray() => new[] { X, Y, Z };
        public static Vector3d operator +(Vector3d a, Vector3d b) => a.Add(b);
        public static Vector3d operator -(Vector3d a, Vector3d b) => a.Subtract(b);
        public static Vector3d operator -(Vector3d a) => a.Negate();
        public static Vector3d operator *(double f, Vector3d v) => v.MultiplyBy(f);
        public static Vector3d operator *(Vector3d v, double f) => v.MultiplyBy(f);
        public static Vector3d operator *(Matrix3d m, Vector3d v) => v.TransformBy(m);
        public static Vector3d operator /(Vector3d v, double f) => v.DivideBy(f);
        public static bool operator ==(Vector3d a, Vector3d b) => a.X == b.X && a.Y == b.Y && a.Z == b.Z;
        public static bool operator !=(Vector3d a, Vector3d b) => !(a == b);
        public override bool Equals(object o) => o is Vector3d p && p == this;
        public override int GetHashCode() => X.GetHashCode() ^ (Y.GetHashCode() * 7) ^ (Z.GetHashCode() * 13);
        public override string ToString() => "(" + Fmt.N(X) + "," + Fmt.N(Y) + "," + Fmt.N(Z) + ")";
    }

    public partial struct Scale3d
    {
        public Scale3d(double f) { X = f; Y = f; Z = f; }
        public Scale3d(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public static Scale3d Identity => new Scale3d(1);
        public override string ToString() => "(" + Fmt.N(X) + "," + Fmt.N(Y) + "," + Fmt.N(Z) + ")";
    }

    public partial struct CoordinateSystem3d
    {
        public CoordinateSystem3d(Point3d origin, Vector3d xAxis, Vector3d yAxis)
        { Origin = origin; Xaxis = xAxis; Yaxis = yAxis; }
        public Point3d Origin { get; }
        public Vector3d Xaxis { get; }
        public Vector3d Yaxis { get; }
        public Vector3d Zaxis => Xaxis.CrossProduct(Yaxis).GetNormal();
    }

    /// <summary>A 4x4 row-major transform; points are column vectors.</summary>
    public partial struct Matrix3d
    {
        private readonly double[] m;
        public Matrix3d(double[] data) { m = (double[])data.Clone(); }
        private double[] M => m ?? new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
        public double this[int row, int col] => M[row * 4 + col];
        public double ElementAt(int row, int col) => M[row * 4 + col];
        public static Matrix3d Identity => new Matrix3d(new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 });
        public bool IsEqualTo(Matrix3d o) { for (int i = 0; i < 16; i++) if (Math.Abs(M[i] - o.M[i]) > 1e-10) return false; return true; }
        public double[] ToArray() => (double[])M.Clone();

        internal Point3d Apply(Point3d p)
        {
            var a = M;
            double x = a[0] * p.X + a[1] * p.Y + a[2] * p.Z + a[3];
            double y = a[4] * p.X + a[5] * p.Y + a[6] * p.Z + a[7];
            double z = a[8] * p.X + a[9] * p.Y + a[10] * p.Z + a[11];
            double w = a[12] * p.X + a[13] * p.Y + a[14] * p.Z + a[15];
            return w == 1 || w == 0 ? new Point3d(x, y, z) : new Point3d(x / w, y / w, z / w);
        }
        internal Vector3d Apply(Vector3d v)
        {
            var a = M;
            return new Vector3d(a[0] * v.X + a[1] * v.Y + a[2] * v.Z, a[4] * v.X + a[5] * v.Y + a[6] * v.Z, a[8] * v.X + a[9] * v.Y + a[10] * v.Z);
        }
        public static Matrix3d operator *(Matrix3d a, Matrix3d b)
        {
            var r = new double[16]; var x = a.M; var y = b.M;
            for (int i = 0; i < 4; i++) for (int j = 0; j < 4; j++) { double s = 0; for (int k = 0; k < 4; k++) s += x[i * 4 + k] * y[k * 4 + j]; r[i * 4 + j] = s; }
            return new Matrix3d(r);
        }
        public Matrix3d PostMultiplyBy(Matrix3d right) => this * right;
        public Matrix3d PreMultiplyBy(Matrix3d left) => left * this;
        public Vector3d Translation => new Vector3d(M[3], M[7], M[11]);
        public double GetScale() => Apply(Vector3d.XAxis).Length;
        public CoordinateSystem3d CoordinateSystem3d => new CoordinateSystem3d(Apply(Point3d.Origin), Apply(Vector3d.XAxis), Apply(Vector3d.YAxis));
        public double Determinant { get { var a = M; return a[0] * (a[5] * a[10] - a[6] * a[9]) - a[1] * (a[4] * a[10] - a[6] * a[8]) + a[2] * (a[4] * a[9] - a[5] * a[8]); } }

        public Matrix3d Inverse()
        {
            var a = (double[])M.Clone(); var inv = Identity.ToArray();
            for (int c = 0; c < 4; c++)
            {
                int piv = c; for (int r = c + 1; r < 4; r++) if (Math.Abs(a[r * 4 + c]) > Math.Abs(a[piv * 4 + c])) piv = r;
                if (Math.Abs(a[piv * 4 + c]) < 1e-300) throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput);
                for (int k = 0; k < 4; k++) { var t = a[c * 4 + k]; a[c * 4 + k] = a[piv * 4 + k]; a[piv * 4 + k] = t; t = inv[c * 4 + k]; inv[c * 4 + k] = inv[piv * 4 + k]; inv[piv * 4 + k] = t; }
                var d = a[c * 4 + c];
                for (int k = 0; k < 4; k++) { a[c * 4 + k] /= d; inv[c * 4 + k] /= d; }
                for (int r = 0; r < 4; r++) if (r != c) { var f = a[r * 4 + c]; if (f == 0) continue; for (int k = 0; k < 4; k++) { a[r * 4 + k] -= f * a[c * 4 + k]; inv[r * 4 + k] -= f * inv[c * 4 + k]; } }
            }
            return new Matrix3d(inv);
        }

        public static Matrix3d Displacement(Vector3d v) => new Matrix3d(new double[] { 1, 0, 0, v.X, 0, 1, 0, v.Y, 0, 0, 1, v.Z, 0, 0, 0, 1 });
        public static Matrix3d Scaling(double f, Point3d c) =>
            new Matrix3d(new double[] { f, 0, 0, c.X * (1 - f), 0, f, 0, c.Y * (1 - f), 0, 0, f, c.Z * (1 - f), 0, 0, 0, 1 });
        public static Matrix3d Rotation(double angle, Vector3d axis, Point3d c)
        {
            var n = axis.GetNormal(); double x = n.X, y = n.Y, z = n.Z, co = Math.Cos(angle), s = Math.Sin(angle), t = 1 - co;
            var r = new Matrix3d(new double[] {
                t*x*x+co, t*x*y-s*z, t*x*z+s*y, 0,
                t*x*y+s*z, t*y*y+co, t*y*z-s*x, 0,
                t*x*z-s*y, t*y*z+s*x, t*z*z+co, 0,
                0,0,0,1 });
            return Displacement(c.GetAsVector()) * r * Displacement(c.GetAsVector().Negate());
        }
        public static Matrix3d Mirroring(Plane p)
        {
            var n = p.Normal.GetNormal(); double x = n.X, y = n.Y, z = n.Z;
            var r = new Matrix3d(new double[] { 1 - 2 * x * x, -2 * x * y, -2 * x * z, 0, -2 * x * y, 1 - 2 * y * y, -2 * y * z, 0, -2 * x * z, -2 * y * z, 1 - 2 * z * z, 0, 0, 0, 0, 1 });
            var o = p.PointOnPlane.GetAsVector();
            return Displacement(o) * r * Displacement(o.Negate());
        }
        public static Matrix3d Mirroring(Line3d l)
        {
            // mirror in the plane holding the line and the Z axis (2D mirror), or a 180 degree turn about a 3D line
            var d = l.Direction; var n = d.CrossProduct(Vector3d.ZAxis);
            if (n.IsZeroLength()) return Rotation(Math.PI, d, l.PointOnLine);
            return Mirroring(new Plane(l.PointOnLine, n));
        }
        public static Matrix3d Mirroring(Point3d p) => Scaling(-1, p);
        public static Matrix3d AlignCoordinateSystem(Point3d fromOrigin, Vector3d fromX, Vector3d fromY, Vector3d fromZ, Point3d toOrigin, Vector3d toX, Vector3d toY, Vector3d toZ)
        {
            var from = Basis(fromOrigin, fromX, fromY, fromZ);
            var to = Basis(toOrigin, toX, toY, toZ);
            return to * from.Inverse();
        }
        private static Matrix3d Basis(Point3d o, Vector3d x, Vector3d y, Vector3d z) =>
            new Matrix3d(new double[] { x.X, y.X, z.X, o.X, x.Y, y.Y, z.Y, o.Y, x.Z, y.Z, z.Z, o.Z, 0, 0, 0, 1 });
        public static Matrix3d PlaneToWorld(Vector3d normal) => PlaneToWorld(new Plane(Point3d.Origin, normal));
        public static Matrix3d PlaneToWorld(Plane p) => Basis(p.PointOnPlane, p.XAxisOf, p.YAxisOf, p.Normal);
        public static Matrix3d Projection(Plane p, Vector3d dir)
        {
            var n = p.Normal.GetNormal(); var d = dir.GetNormal(); var dn = d.DotProduct(n); var o = p.PointOnPlane.GetAsVector();
            var r = new double[16];
            for (int i = 0; i < 3; i++) for (int j = 0; j < 3; j++) r[i * 4 + j] = (i == j ? 1 : 0) - d[i] * n[j] / dn;
            for (int i = 0; i < 3; i++) r[i * 4 + 3] = d[i] * o.DotProduct(n) / dn;
            r[15] = 1;
            return new Matrix3d(r);
        }
        public override string ToString() => string.Join(",", M);
    }

    public partial struct Matrix2d
    {
        private readonly double[] m;
        public Matrix2d(double[] d) { m = (double[])d.Clone(); }
        private double[] M => m ?? new double[] { 1, 0, 0, 0, 1, 0, 0, 0, 1 };
        public static Matrix2d Identity => new Matrix2d(new double[] { 1, 0, 0, 0, 1, 0, 0, 0, 1 });
        internal Point2d Apply(Point2d p) => new Point2d(M[0] * p.X + M[1] * p.Y + M[2], M[3] * p.X + M[4] * p.Y + M[5]);
        internal Vector2d Apply(Vector2d p) => new Vector2d(M[0] * p.X + M[1] * p.Y, M[3] * p.X + M[4] * p.Y);
        public static Matrix2d Displacement(Vector2d v) => new Matrix2d(new double[] { 1, 0, v.X, 0, 1, v.Y, 0, 0, 1 });
        public static Matrix2d Rotation(double a, Point2d c)
        {
            double co = Math.Cos(a), s = Math.Sin(a);
            return new Matrix2d(new double[] { co, -s, c.X - co * c.X + s * c.Y, s, co, c.Y - s * c.X - co * c.Y, 0, 0, 1 });
        }
        public static Matrix2d Scaling(double f, Point2d c) => new Matrix2d(new double[] { f, 0, c.X * (1 - f), 0, f, c.Y * (1 - f), 0, 0, 1 });
    }

    public partial class Plane
    {
        public Plane() : this(Point3d.Origin, Vector3d.ZAxis) { }
        public Plane(Point3d origin, Vector3d normal)
        {
            PointOnPlane = origin; Normal = normal.GetNormal();
            // the X axis follows the arbitrary-axis rule: world X for the XY plane, else a perpendicular
            if (Math.Abs(Normal.X) < 1.0 / 64 && Math.Abs(Normal.Y) < 1.0 / 64) XAxisOf = Vector3d.YAxis.CrossProduct(Normal).GetNormal();
            else XAxisOf = Vector3d.ZAxis.CrossProduct(Normal).GetNormal();
        }
        public Plane(Point3d origin, Vector3d uAxis, Vector3d vAxis)
        {
            PointOnPlane = origin; Normal = uAxis.CrossProduct(vAxis).GetNormal(); XAxisOf = uAxis.GetNormal();
        }
        public Plane(Point3d a, Point3d b, Point3d c) : this(a, b - a, c - a) { }
        public Point3d PointOnPlane { get; private set; }
        public Vector3d Normal { get; private set; }
        internal Vector3d XAxisOf { get; private set; }
        internal Vector3d YAxisOf => Normal.CrossProduct(XAxisOf).GetNormal();
        public void Set(Point3d origin, Vector3d normal) { var p = new Plane(origin, normal); PointOnPlane = p.PointOnPlane; Normal = p.Normal; XAxisOf = p.XAxisOf; }
        public CoordinateSystem3d GetCoordinateSystem() => new CoordinateSystem3d(PointOnPlane, XAxisOf, YAxisOf);
        internal Point2d ToPlane(Point3d p) { var v = p - PointOnPlane; return new Point2d(v.DotProduct(XAxisOf), v.DotProduct(YAxisOf)); }
        public Point3d EvaluatePoint(Point2d p) => PointOnPlane + XAxisOf * p.X + YAxisOf * p.Y;
        public double DistanceTo(Point3d p) => Math.Abs((p - PointOnPlane).DotProduct(Normal));
        public double SignedDistanceTo(Point3d p) => (p - PointOnPlane).DotProduct(Normal);
        public Point3d ClosestPointTo(Point3d p) => p - Normal * SignedDistanceTo(p);
        public bool IsOn(Point3d p) => DistanceTo(p) <= 1e-9;
        internal Point3d ProjectAlong(Point3d p, Vector3d dir) { var dn = dir.DotProduct(Normal); return dn == 0 ? p : p - dir * (SignedDistanceTo(p) / dn); }
        public Point3d[] IntersectWith(LinearEntity3d line) => IntersectWith(line, Tolerance.Global);
        public Point3d[] IntersectWith(LinearEntity3d line, Tolerance t)
        {
            var d = line.Direction; var dn = d.DotProduct(Normal);
            if (Math.Abs(dn) < 1e-12) return null;
            var s = -SignedDistanceTo(line.PointOnLine) / dn;
            if (!line.IsParamOn(s)) return null;
            return new[] { line.PointOnLine + d * s };
        }
        public Plane TransformBy(Matrix3d m) { var p = new Plane(PointOnPlane.TransformBy(m), XAxisOf.TransformBy(m), YAxisOf.TransformBy(m)); PointOnPlane = p.PointOnPlane; Normal = p.Normal; XAxisOf = p.XAxisOf; return this; }
    }

    public partial class Entity3d : ICloneable
    {
        public virtual object Clone() => MemberwiseClone();
        public virtual Entity3d TransformBy(Matrix3d m) => this;
        public virtual bool IsOn(Point3d p) => IsOn(p, Tolerance.Global);
        public virtual bool IsOn(Point3d p, Tolerance t) => false;
    }

    public partial class PointOnCurve3d
    {
        public PointOnCurve3d(Curve3d c, double param) { Curve = c; Parameter = param; Point = c.EvaluatePoint(param); }
        public Curve3d Curve { get; }
        public double Parameter { get; }
        public Point3d Point { get; }
        public Point3d GetPoint() => Point;
    }

    public abstract partial class Curve3d : Entity3d
    {
        public abstract Point3d EvaluatePoint(double param);
        public abstract double GetParameterOf(Point3d p);
        public abstract Interval GetInterval();
        public Point3d StartPoint => EvaluatePoint(GetInterval().LowerBound);
        public Point3d EndPoint => EvaluatePoint(GetInterval().UpperBound);
        public virtual double GetLength(double from, double to) => GetLength(from, to, 1e-9);
        public virtual double GetLength(double from, double to, double tol)
        {
            int n = 256; double s = 0; var p = EvaluatePoint(from);
            for (int i = 1; i <= n; i++) { var q = EvaluatePoint(from + (to - from) * i / n); s += p.DistanceTo(q); p = q; }
            return s;
        }
        public virtual PointOnCurve3d GetClosestPointTo(Point3d p) => new PointOnCurve3d(this, GetParameterOf(p));
        public virtual PointOnCurve3d GetClosestPointTo(Point3d p, Tolerance t) => GetClosestPointTo(p);
        public virtual Point3d[] IntersectWith(Curve3d other) => IntersectWith(other, Tolerance.Global);
        public virtual Point3d[] IntersectWith(Curve3d other, Tolerance t)
        {
            var r = CurveMath.Intersect(this, other);
            return r.Count == 0 ? null : r.ToArray();
        }
        public override bool IsOn(Point3d p, Tolerance t) => GetClosestPointTo(p).Point.DistanceTo(p) <= Math.Max(t.EqualPoint, 1e-9);
        public virtual double GetDistanceTo(Point3d p) => GetClosestPointTo(p).Point.DistanceTo(p);
        public virtual double DistanceTo(Point3d p) => GetDistanceTo(p);
        public bool IsClosed() => StartPoint.IsEqualTo(EndPoint);
        /// <summary>The curve projected along a direction onto a plane.</summary>
        public Entity3d GetProjectedEntity(Plane p, Vector3d direction) => ((Entity3d)Clone()).TransformBy(Matrix3d.Projection(p, direction));
    }

    public partial struct Interval
    {
        public Interval(double lower, double upper, double tol) { LowerBound = lower; UpperBound = upper; }
        public double LowerBound { get; }
        public double UpperBound { get; }
        public double Length => UpperBound - LowerBound;
        public double Element => LowerBound;
    }

    public abstract partial class LinearEntity3d : Curve3d
    {
        protected LinearEntity3d(Point3d p, Vector3d dir) { PointOnLine = p; Direction = dir; }
        public Point3d PointOnLine { get; protected set; }
        /// <summary>Unnormalised for segments (start to end).</summary>
        public Vector3d Direction { get; protected set; }
        internal virtual bool IsParamOn(double s) => true;
        public override Point3d EvaluatePoint(double s) => PointOnLine + Direction * s;
        public override double GetParameterOf(Point3d p)
        {
            var l2 = Direction.LengthSqrd; if (l2 == 0) return 0;
            var s = (p - PointOnLine).DotProduct(Direction) / l2;
            var iv = GetInterval(); return Math.Max(iv.LowerBound, Math.Min(iv.UpperBound, s));
        }
        public bool IsParallelTo(LinearEntity3d o) => Direction.IsParallelTo(o.Direction);
        public bool IsParallelTo(LinearEntity3d o, Tolerance t) => Direction.IsParallelTo(o.Direction, t);
        public bool IsPerpendicularTo(LinearEntity3d o) => Direction.IsPerpendicularTo(o.Direction);
        public Line3d GetLine() => new Line3d(PointOnLine, Direction);
        public Point3d[] IntersectWith(Plane p) => p.IntersectWith(this);
        public override Entity3d TransformBy(Matrix3d m) { PointOnLine = PointOnLine.TransformBy(m); Direction = Direction.TransformBy(m); return this; }
    }

    public partial class Line3d : LinearEntity3d
    {
        public Line3d() : base(Point3d.Origin, Vector3d.XAxis) { }
        public Line3d(Point3d a, Point3d b) : base(a, (b - a).GetNormal()) { }
        public Line3d(Point3d p, Vector3d dir) : base(p, dir.GetNormal()) { }
        public void Set(Point3d a, Point3d b) { PointOnLine = a; Direction = (b - a).GetNormal(); }
        public void Set(Point3d p, Vector3d d) { PointOnLine = p; Direction = d.GetNormal(); }
        public override Interval GetInterval() => new Interval(-1e99, 1e99, 0);
        public override double GetParameterOf(Point3d p) => (p - PointOnLine).DotProduct(Direction);
    }

    public partial class LineSegment3d : LinearEntity3d
    {
        public LineSegment3d() : base(Point3d.Origin, Vector3d.XAxis) { }
        public LineSegment3d(Point3d a, Point3d b) : base(a, b - a) { }
        public void Set(Point3d a, Point3d b) { PointOnLine = a; Direction = b - a; }
        public override Interval GetInterval() => new Interval(0, 1, 0);
        internal override bool IsParamOn(double s) => s >= -1e-9 && s <= 1 + 1e-9;
        public double Length => Direction.Length;
        public Point3d MidPoint => PointOnLine + Direction * 0.5;
        public new Point3d StartPoint => PointOnLine;
        public new Point3d EndPoint => PointOnLine + Direction;
    }

    public partial class CircularArc3d : Curve3d
    {
        public CircularArc3d() : this(Point3d.Origin, Vector3d.ZAxis, 1) { }
        public CircularArc3d(Point3d center, Vector3d normal, double radius) : this(center, normal, new Plane(center, normal).XAxisOf, radius, 0, 2 * Math.PI) { }
        public CircularArc3d(Point3d center, Vector3d normal, Vector3d refVec, double radius, double startAngle, double endAngle)
        { Center = center; Normal = normal.GetNormal(); ReferenceVector = refVec.GetNormal(); Radius = radius; StartAngle = startAngle; EndAngle = endAngle; }
        public CircularArc3d(Point3d a, Point3d b, Point3d c)
        {
            var cc = CurveMath.CircleThrough(a, b, c, out var r, out var n);
            Center = cc; Radius = r; Normal = n; ReferenceVector = (a - cc).GetNormal(); StartAngle = 0;
            EndAngle = ReferenceVector.GetAngleTo(c - cc, n);
        }
        public Point3d Center { get; set; }
        public Vector3d Normal { get; set; }
        public double Radius { get; set; }
        public Vector3d ReferenceVector { get; set; }
        public double StartAngle { get; set; }
        public double EndAngle { get; set; }
        private Vector3d YRef => Normal.CrossProduct(ReferenceVector).GetNormal();
        public override Point3d EvaluatePoint(double a) => Center + ReferenceVector * (Radius * Math.Cos(a)) + YRef * (Radius * Math.Sin(a));
        public override Interval GetInterval() => new Interval(StartAngle, EndAngle, 0);
        public override double GetParameterOf(Point3d p)
        {
            var v = p - Center; var a = Math.Atan2(v.DotProduct(YRef), v.DotProduct(ReferenceVector));
            while (a < StartAngle) a += 2 * Math.PI; while (a > StartAngle + 2 * Math.PI) a -= 2 * Math.PI;
            if (a <= EndAngle) return a;
            return (EvaluatePoint(StartAngle).DistanceTo(p) < EvaluatePoint(EndAngle).DistanceTo(p)) ? StartAngle : EndAngle;
        }
        public override double GetLength(double from, double to, double tol) => Math.Abs(to - from) * Radius;
        public new Point3d StartPoint => EvaluatePoint(StartAngle);
        public new Point3d EndPoint => EvaluatePoint(EndAngle);
        public override Entity3d TransformBy(Matrix3d m)
        {
            var s = StartPoint.TransformBy(m); var c = Center.TransformBy(m);
            Radius = Radius * m.GetScale(); Normal = Normal.TransformBy(m).GetNormal(); ReferenceVector = (s - c).GetNormal(); EndAngle -= StartAngle; StartAngle = 0; Center = c;
            return this;
        }
    }

    /// <summary>An ellipse (or circle) in 3d; lines are cut with it in its own scaled frame.</summary>
    public partial class EllipticalArc3d : Curve3d
    {
        public EllipticalArc3d(Point3d center, Vector3d majorAxis, Vector3d minorAxis, double majorRadius, double minorRadius) : this(center, majorAxis, minorAxis, majorRadius, minorRadius, 0, 2 * Math.PI) { }
        public EllipticalArc3d(Point3d center, Vector3d majorAxis, Vector3d minorAxis, double majorRadius, double minorRadius, double startAngle, double endAngle)
        { Center = center; MajorAxis = majorAxis.GetNormal(); MinorAxis = minorAxis.GetNormal(); MajorRadius = majorRadius; MinorRadius = minorRadius; StartAngle = startAngle; EndAngle = endAngle; }
        public Point3d Center { get; }
        public Vector3d MajorAxis { get; }
        public Vector3d MinorAxis { get; }
        public Vector3d Normal => MajorAxis.CrossProduct(MinorAxis).GetNormal();
        public double MajorRadius { get; }
        public double MinorRadius { get; }
        public double StartAngle { get; }
        public double EndAngle { get; }
        public override Point3d EvaluatePoint(double a) => Center + MajorAxis * (MajorRadius * Math.Cos(a)) + MinorAxis * (MinorRadius * Math.Sin(a));
        public override Interval GetInterval() => new Interval(StartAngle, EndAngle, 0);
        public override double GetParameterOf(Point3d p) { var v = p - Center; var a = Math.Atan2(v.DotProduct(MinorAxis) / MinorRadius, v.DotProduct(MajorAxis) / MajorRadius); return a < StartAngle ? a + 2 * Math.PI : a; }
        public override Point3d[] IntersectWith(Curve3d other, Tolerance t)
        {
            if (!(other is LinearEntity3d l)) return base.IntersectWith(other, t);
            Point3d Local(Point3d p) { var v = p - Center; return new Point3d(v.DotProduct(MajorAxis) / MajorRadius, v.DotProduct(MinorAxis) / MinorRadius, v.DotProduct(Normal)); }
            var a = Local(l.PointOnLine); var d = Local(l.PointOnLine + l.Direction) - a;
            var r = new List<Point3d>();
            foreach (var s in CurveMath.LineCircle(a, d, Point3d.Origin, 1))
            {
                if (!l.IsParamOn(s)) continue;
                var q = l.EvaluatePoint(s); var ang = GetParameterOf(q);
                if (Math.Abs((q - Center).DotProduct(Normal)) < 1e-6 && ang <= EndAngle + 1e-9) r.Add(q);
            }
            return r.Count == 0 ? null : r.ToArray();
        }
    }

    public partial class Curve2d : ICloneable
    {
        public virtual object Clone() => MemberwiseClone();
        public virtual bool IsClosed() => false;
        public virtual Point2d StartPoint => Point2d.Origin;
        public virtual Point2d EndPoint => Point2d.Origin;
        public virtual double GetDistanceTo(Point2d p) => Math.Min(StartPoint.DistanceTo(p), EndPoint.DistanceTo(p));
        public virtual bool IsPeriodic(out double period) { period = 0; return false; }
        public virtual Curve2d GetReverseParameterCurve() => (Curve2d)Clone();
    }

    public partial class EllipticalArc2d : Curve2d
    {
        public EllipticalArc2d(Point2d center, Vector2d majorAxis, Vector2d minorAxis, double majorRadius, double minorRadius, double startAngle, double endAngle)
        { Center = center; MajorAxis = majorAxis.GetNormal(); MinorAxis = minorAxis.GetNormal(); MajorRadius = majorRadius; MinorRadius = minorRadius; StartAngle = startAngle; EndAngle = endAngle; }
        public Point2d Center { get; }
        public Vector2d MajorAxis { get; }
        public Vector2d MinorAxis { get; }
        public double MajorRadius { get; }
        public double MinorRadius { get; }
        public double StartAngle { get; }
        public double EndAngle { get; }
        public override bool IsClosed() => Math.Abs(EndAngle - StartAngle - 2 * Math.PI) < 1e-9;
    }

    public partial class KnotCollection : System.Collections.ObjectModel.Collection<double>
    {
        public double Tolerance { get; set; } = 1e-9;
    }

    public partial class NurbCurve2dData
    {
        public int Degree { get; set; } = 3;
        public bool Rational { get; set; }
        public Point2dCollection ControlPoints { get; set; } = new Point2dCollection();
        public KnotCollection Knots { get; set; } = new KnotCollection();
        public DoubleCollection Weights { get; set; } = new DoubleCollection();
    }

    public partial class NurbCurve2dFitData
    {
        public Point2dCollection FitPoints { get; set; } = new Point2dCollection();
        public Vector2d StartTangent { get; set; }
        public Vector2d EndTangent { get; set; }
        public int Degree { get; set; } = 3;
        public Tolerance FitTolerance { get; set; } = Tolerance.Global;
    }

    /// <summary>A 2D spline kept as its definition data (control points, knots) or fit data.</summary>
    public partial class NurbCurve2d : Curve2d
    {
        public NurbCurve2d(NurbCurve2dData data) { DefinitionData = data; }
        public NurbCurve2d(Point2dCollection fitPoints, int degree) { FitData = new NurbCurve2dFitData { FitPoints = fitPoints, Degree = degree }; DefinitionData = new NurbCurve2dData { Degree = degree, ControlPoints = fitPoints }; }
        public NurbCurve2dData DefinitionData { get; }
        public NurbCurve2dFitData FitData { get; }
        public bool HasFitData => FitData != null;
        public override bool IsClosed() { var c = DefinitionData.ControlPoints; return c.Count > 1 && c[0].IsEqualTo(c[c.Count - 1]); }
    }

    public partial class Line2d : Curve2d
    {
        public Line2d(Point2d a, Point2d b) { PointOnLine = a; Direction = (b - a).GetNormal(); }
        public Line2d(Point2d p, Vector2d d) { PointOnLine = p; Direction = d.GetNormal(); }
        public Point2d PointOnLine { get; protected set; }
        public Vector2d Direction { get; protected set; }
        public PointOnCurve2d GetClosestPointTo(Point2d p) => new PointOnCurve2d(PointOnLine + Direction * (p - PointOnLine).DotProduct(Direction));
        public override double GetDistanceTo(Point2d p) => GetClosestPointTo(p).Point.DistanceTo(p);
        public override Point2d StartPoint => PointOnLine;
        public override Point2d EndPoint => PointOnLine + Direction;
        public Point2d[] IntersectWith(Line2d o)
        {
            var d = Direction.X * o.Direction.Y - Direction.Y * o.Direction.X; if (Math.Abs(d) < 1e-12) return null;
            var w = o.PointOnLine - PointOnLine; var s = (w.X * o.Direction.Y - w.Y * o.Direction.X) / d;
            return new[] { PointOnLine + Direction * s };
        }
    }

    public partial class PointOnCurve2d
    {
        public PointOnCurve2d(Point2d p) { Point = p; }
        public Point2d Point { get; }
    }

    public partial class LineSegment2d : Curve2d
    {
        public LineSegment2d(Point2d a, Point2d b) { start = a; end = b; }
        private readonly Point2d start, end;
        public override Point2d StartPoint => start;
        public override Point2d EndPoint => end;
        public override double GetDistanceTo(Point2d p)
        {
            var d = end - start; var l2 = d.LengthSqrd; if (l2 == 0) return start.DistanceTo(p);
            var t = Math.Max(0, Math.Min(1, (p - start).DotProduct(d) / l2)); return (start + d * t).DistanceTo(p);
        }
        public Point2d[] IntersectWith(LineSegment2d o)
        {
            var p = CurveMath.LineLine(new Point3d(start.X, start.Y, 0), new Vector3d(Direction.X, Direction.Y, 0), new Point3d(o.start.X, o.start.Y, 0), new Vector3d(o.Direction.X, o.Direction.Y, 0), out var s, out var t);
            if (!p.HasValue || s < -1e-9 || s > 1 + 1e-9 || t < -1e-9 || t > 1 + 1e-9) return null;
            return new[] { new Point2d(p.Value.X, p.Value.Y) };
        }
        public double Length => StartPoint.DistanceTo(EndPoint);
        public Point2d MidPoint => new Point2d((StartPoint.X + EndPoint.X) / 2, (StartPoint.Y + EndPoint.Y) / 2);
        public Vector2d Direction => EndPoint - StartPoint;
    }

    public partial class CircularArc2d : Curve2d
    {
        public CircularArc2d(Point2d center, double radius) : this(center, radius, 0, 2 * Math.PI, Vector2d.XAxis, false) { }
        public CircularArc2d(Point2d center, double radius, double startAngle, double endAngle, Vector2d refVec, bool isClockWise)
        { Center = center; Radius = radius; StartAngle = startAngle; EndAngle = endAngle; IsClockWise = isClockWise; ReferenceVector = refVec; }
        public CircularArc2d(Point2d a, Point2d b, Point2d c)
        {
            var cc = CurveMath.CircleThrough(new Point3d(a.X, a.Y, 0), new Point3d(b.X, b.Y, 0), new Point3d(c.X, c.Y, 0), out var r, out var n);
            Center = new Point2d(cc.X, cc.Y); Radius = r; IsClockWise = n.Z < 0; ReferenceVector = Vector2d.XAxis;
            var sa = (a - Center).Angle; var ea = (c - Center).Angle;
            if (IsClockWise) { var t = sa; sa = ea; ea = t; }
            StartAngle = sa; EndAngle = ea < sa ? ea + 2 * Math.PI : ea;
        }
        public Point2d Center { get; }
        public double Radius { get; }
        public double StartAngle { get; }
        public double EndAngle { get; }
        public bool IsClockWise { get; }
        public Vector2d ReferenceVector { get; }
        public override bool IsClosed() => Math.Abs(EndAngle - StartAngle) >= 2 * Math.PI - 1e-9;
        /// <summary>The same arc run the other way: a clockwise arc becomes counter-clockwise over the same points.</summary>
        public override Curve2d GetReverseParameterCurve() => new CircularArc2d(Center, Radius, StartAngle, EndAngle, ReferenceVector, !IsClockWise);
        public override Point2d StartPoint => IsClockWise ? At(EndAngle) : At(StartAngle);
        public override Point2d EndPoint => IsClockWise ? At(StartAngle) : At(EndAngle);
        private Point2d At(double a) => new Point2d(Center.X + Radius * Math.Cos(a), Center.Y + Radius * Math.Sin(a));
    }

    public partial class Point3dCollection : System.Collections.ObjectModel.Collection<Point3d>, IDisposable
    {
        public Point3dCollection() { }
        public Point3dCollection(int capacity) { }
        public Point3dCollection(Point3d[] pts) { foreach (var p in pts) Add(p); }
        public int IndexOf(Point3d p, int start) { for (int i = start; i < Count; i++) if (this[i] == p) return i; return -1; }
        public new int Add(Point3d p) { base.Add(p); return Count - 1; }
        public Point3d[] ToArray() { var a = new Point3d[Count]; CopyTo(a, 0); return a; }
        public void Dispose() { }
    }

    public partial class Point2dCollection : System.Collections.ObjectModel.Collection<Point2d>, IDisposable
    {
        public Point2dCollection() { }
        public Point2dCollection(int capacity) { }
        public Point2dCollection(Point2d[] pts) { foreach (var p in pts) Add(p); }
        public new int Add(Point2d p) { base.Add(p); return Count - 1; }
        public Point2d[] ToArray() { var a = new Point2d[Count]; CopyTo(a, 0); return a; }
        public void Dispose() { }
    }

    public partial class DoubleCollection : System.Collections.ObjectModel.Collection<double>, IDisposable
    {
        public DoubleCollection() { }
        public DoubleCollection(int capacity) { }
        public DoubleCollection(double[] v) { foreach (var d in v) Add(d); }
        public new int Add(double d) { base.Add(d); return Count - 1; }
        public double[] ToArray() { var a = new double[Count]; CopyTo(a, 0); return a; }
        public void Dispose() { }
    }

    public partial class IntegerCollection : System.Collections.ObjectModel.Collection<int>, IDisposable
    {
        public IntegerCollection() { }
        public IntegerCollection(int capacity) { }
        public IntegerCollection(int[] v) { foreach (var d in v) Add(d); }
        public new int Add(int d) { base.Add(d); return Count - 1; }
        public int[] ToArray() { var a = new int[Count]; CopyTo(a, 0); return a; }
        public void Dispose() { }
    }

    public partial class Curve2dCollection : System.Collections.ObjectModel.Collection<Curve2d>
    {
        public new int Add(Curve2d c) { base.Add(c); return Count - 1; }
    }

    /// <summary>Number formatting and curve math shared by the stand-in.</summary>
    internal static partial class Fmt
    {
        public static string N(double d) => Math.Round(d, 6).ToString("0.######", System.Globalization.CultureInfo.InvariantCulture);
    }

    internal static partial class CurveMath
    {
        public static Point3d CircleThrough(Point3d a, Point3d b, Point3d c, out double r, out Vector3d n)
        {
            var ab = b - a; var ac = c - a; n = ab.CrossProduct(ac);
            var n2 = n.LengthSqrd;
            var cc = a + (n.CrossProduct(ab) * ac.LengthSqrd + ac.CrossProduct(n) * ab.LengthSqrd) / (2 * n2);
            n = n.GetNormal(); r = cc.DistanceTo(a); return cc;
        }

        /// <summary>Intersections of two 3d curves by sampling then refining (lines, arcs).</summary>
        public static List<Point3d> Intersect(Curve3d a, Curve3d b)
        {
            var res = new List<Point3d>();
            if (a is LinearEntity3d la && b is LinearEntity3d lb)
            {
                var p = LineLine(la.PointOnLine, la.Direction, lb.PointOnLine, lb.Direction, out var s, out var t);
                if (p.HasValue && la.IsParamOn(s) && lb.IsParamOn(t)) res.Add(p.Value);
                return res;
            }
            if (b is LinearEntity3d && !(a is LinearEntity3d)) { var t = a; a = b; b = t; }
            if (a is LinearEntity3d l && b is CircularArc3d c)
            {
                foreach (var s in LineCircle(l.PointOnLine, l.Direction, c.Center, c.Radius))
                    if (l.IsParamOn(s)) { var p = l.EvaluatePoint(s); if (c.IsOn(p)) res.Add(p); }
                return res;
            }
            if (a is CircularArc3d c1 && b is CircularArc3d c2)
            {
                foreach (var p in CircleCircle(c1.Center, c1.Radius, c2.Center, c2.Radius, c1.Normal))
                    if (c1.IsOn(p) && c2.IsOn(p)) res.Add(p);
            }
            return res;
        }

        public static Point3d? LineLine(Point3d p, Vector3d d, Point3d q, Vector3d e, out double s, out double t)
        {
            s = t = 0;
            var w = p - q; double a = d.DotProduct(d), b = d.DotProduct(e), c = e.DotProduct(e), dd = d.DotProduct(w), ee = e.DotProduct(w);
            var den = a * c - b * b;
            if (Math.Abs(den) <= 1e-12 * a * c) return null;
            s = (b * ee - c * dd) / den; t = (a * ee - b * dd) / den;
            var p1 = p + d * s; var p2 = q + e * t;
            if (p1.DistanceTo(p2) > 1e-6 * Math.Max(1, p1.GetAsVector().Length)) return null;
            return p1;
        }

        public static List<double> LineCircle(Point3d p, Vector3d d, Point3d c, double r)
        {
            var res = new List<double>();
            var f = p - c; double a = d.DotProduct(d), b = 2 * f.DotProduct(d), cc = f.DotProduct(f) - r * r;
            var disc = b * b - 4 * a * cc;
            if (disc < -1e-9 * Math.Max(1, r * r) || a == 0) return res;
            if (disc < 0) disc = 0;
            var sq = Math.Sqrt(disc);
            res.Add((-b - sq) / (2 * a)); if (sq > 1e-12) res.Add((-b + sq) / (2 * a));
            return res;
        }

        public static List<Point3d> CircleCircle(Point3d c1, double r1, Point3d c2, double r2, Vector3d n)
        {
            var res = new List<Point3d>();
            var v = c2 - c1; var d = v.Length;
            if (d < 1e-12 || d > r1 + r2 + 1e-9 || d < Math.Abs(r1 - r2) - 1e-9) return res;
            var a = (r1 * r1 - r2 * r2 + d * d) / (2 * d); var h2 = r1 * r1 - a * a; var h = h2 > 0 ? Math.Sqrt(h2) : 0;
            var u = v / d; var pm = c1 + u * a; var perp = n.CrossProduct(u).GetNormal();
            res.Add(pm + perp * h); if (h > 1e-12) res.Add(pm - perp * h);
            return res;
        }
    }
}
