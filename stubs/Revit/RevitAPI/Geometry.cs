// A plain stand-in for Revit's API (geometry), written for this project: points, bound lines, curve loops,
// boxes, and solids as vertical prisms (a plan polygon between two heights) whose volume, area, faces,
// triangles and intersections compute for real. Units are feet, as in Revit. Not the maker's code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.Revit.DB
{
    public class XYZ
    {
        public XYZ(double x, double y, double z) { X = x; Y = y; Z = z; }
        public double X { get; }
        public double Y { get; }
        public double Z { get; }
        public double DistanceTo(XYZ p) => Math.Sqrt((X - p.X) * (X - p.X) + (Y - p.Y) * (Y - p.Y) + (Z - p.Z) * (Z - p.Z));
        public override string ToString() => $"({X * 304.8:0.#}, {Y * 304.8:0.#}, {Z * 304.8:0.#}) mm";
    }

    public abstract class GeometryObject { }

    public abstract class Curve : GeometryObject
    {
        internal XYZ Start, End;
        public double Length => Start.DistanceTo(End);
    }

    public class Line : Curve
    {
        public static Line CreateBound(XYZ p1, XYZ p2)
        {
            if (p1.DistanceTo(p2) < 0.001) throw new ArgumentException("Curve length is too small.");
            return new Line { Start = p1, End = p2 };
        }
    }

    public class CurveLoop : IEnumerable<Curve>
    {
        readonly List<Curve> curves = new List<Curve>();
        public void Append(Curve c) { curves.Add(c); }
        public IEnumerator<Curve> GetEnumerator() => curves.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => curves.GetEnumerator();
    }

    public class BoundingBoxXYZ
    {
        public XYZ Min { get; internal set; }
        public XYZ Max { get; internal set; }
    }

    public class Outline
    {
        internal readonly XYZ Min, Max;
        public Outline(XYZ min, XYZ max) { Min = min; Max = max; }
        internal bool Intersects(BoundingBoxXYZ b) =>
            b.Min.X <= Max.X && b.Max.X >= Min.X && b.Min.Y <= Max.Y && b.Max.Y >= Min.Y && b.Min.Z <= Max.Z && b.Max.Z >= Min.Z;
    }

    public class Transform
    {
        public static Transform Identity { get; } = new Transform();
        public XYZ OfPoint(XYZ p) => p;
    }

    public class Options
    {
        public bool ComputeReferences { get; set; }
    }

    public class GeometryElement : IEnumerable<GeometryObject>
    {
        readonly List<GeometryObject> items;
        internal GeometryElement(params GeometryObject[] objects) { items = objects.ToList(); }
        public IEnumerator<GeometryObject> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
    }

    public class GeometryInstance : GeometryObject
    {
        readonly GeometryElement geometry;
        internal GeometryInstance(GeometryElement g) { geometry = g; }
        public GeometryElement GetInstanceGeometry() => geometry;
    }

    /// <summary>A vertical prism: a plan polygon (counter-clockwise) between heights Z0 and Z1.</summary>
    public class Solid : GeometryObject
    {
        internal readonly List<XYZ> Plan;
        internal readonly double Z0, Z1;

        internal Solid(IEnumerable<XYZ> plan, double z0, double z1)
        {
            Plan = plan.Select(p => new XYZ(p.X, p.Y, 0)).ToList();
            if (SignedArea(Plan) < 0) Plan.Reverse();
            Z0 = z0; Z1 = Math.Max(z0, z1);
        }

        static double SignedArea(List<XYZ> pts)
        {
            double a = 0;
            for (int i = 0; i < pts.Count; i++) { var p = pts[i]; var q = pts[(i + 1) % pts.Count]; a += p.X * q.Y - q.X * p.Y; }
            return a / 2;
        }

        double Perimeter => Plan.Select((p, i) => p.DistanceTo(Plan[(i + 1) % Plan.Count])).Sum();
        public double Volume => Plan.Count < 3 ? 0 : SignedArea(Plan) * (Z1 - Z0);
        public double SurfaceArea => Plan.Count < 3 ? 0 : 2 * SignedArea(Plan) + Perimeter * (Z1 - Z0);

        public IEnumerable<Face> Faces
        {
            get
            {
                if (Plan.Count < 3) yield break;
                yield return new Face(Plan.AsEnumerable().Reverse().Select(p => new XYZ(p.X, p.Y, Z0)));
                yield return new Face(Plan.Select(p => new XYZ(p.X, p.Y, Z1)));
                for (int i = 0; i < Plan.Count; i++)
                {
                    var p = Plan[i]; var q = Plan[(i + 1) % Plan.Count];
                    yield return new Face(new[] { new XYZ(p.X, p.Y, Z0), new XYZ(q.X, q.Y, Z0), new XYZ(q.X, q.Y, Z1), new XYZ(p.X, p.Y, Z1) });
                }
            }
        }

        /// <summary>A box of plan size dx by dy centred on c.</summary>
        internal static Solid Rect(XYZ c, double dx, double dy, double z0, double z1) => new Solid(new[]
        {
            new XYZ(c.X - dx / 2, c.Y - dy / 2, 0), new XYZ(c.X + dx / 2, c.Y - dy / 2, 0),
            new XYZ(c.X + dx / 2, c.Y + dy / 2, 0), new XYZ(c.X - dx / 2, c.Y + dy / 2, 0)
        }, z0, z1);

        /// <summary>A straight member of the given width along the plan line from a to b.</summary>
        internal static Solid Band(XYZ a, XYZ b, double width, double z0, double z1)
        {
            double len = Math.Sqrt((b.X - a.X) * (b.X - a.X) + (b.Y - a.Y) * (b.Y - a.Y));
            double nx = -(b.Y - a.Y) / len * width / 2, ny = (b.X - a.X) / len * width / 2;
            return new Solid(new[] { new XYZ(a.X + nx, a.Y + ny, 0), new XYZ(b.X + nx, b.Y + ny, 0), new XYZ(b.X - nx, b.Y - ny, 0), new XYZ(a.X - nx, a.Y - ny, 0) }, z0, z1);
        }

        internal BoundingBoxXYZ Box() => new BoundingBoxXYZ
        {
            Min = new XYZ(Plan.Min(p => p.X), Plan.Min(p => p.Y), Z0),
            Max = new XYZ(Plan.Max(p => p.X), Plan.Max(p => p.Y), Z1)
        };

        /// <summary>Clips this plan by the other (convex) plan and keeps the shared height range.</summary>
        internal Solid Intersect(Solid other)
        {
            var pts = Plan;
            for (int i = 0; i < other.Plan.Count && pts.Count > 0; i++)
            {
                XYZ a = other.Plan[i], b = other.Plan[(i + 1) % other.Plan.Count];
                Func<XYZ, double> side = p => (b.X - a.X) * (p.Y - a.Y) - (b.Y - a.Y) * (p.X - a.X);
                var kept = new List<XYZ>();
                for (int j = 0; j < pts.Count; j++)
                {
                    XYZ p = pts[j], q = pts[(j + 1) % pts.Count];
                    double sp = side(p), sq = side(q);
                    if (sp >= 0) kept.Add(p);
                    if ((sp >= 0) != (sq >= 0))
                    {
                        double t = sp / (sp - sq);
                        kept.Add(new XYZ(p.X + t * (q.X - p.X), p.Y + t * (q.Y - p.Y), 0));
                    }
                }
                pts = kept;
            }
            double z0 = Math.Max(Z0, other.Z0), z1 = Math.Min(Z1, other.Z1);
            return z1 > z0 && pts.Count >= 3 ? new Solid(pts, z0, z1) : new Solid(new XYZ[0], 0, 0);
        }
    }

    public class Face
    {
        readonly List<XYZ> outline;
        internal Face(IEnumerable<XYZ> points) { outline = points.ToList(); }
        /// <summary>Fan triangulation of the (convex) face outline.</summary>
        public Mesh Triangulate() => new Mesh(Enumerable.Range(1, outline.Count - 2).Select(i => new MeshTriangle(outline[0], outline[i], outline[i + 1])).ToList());
    }

    public class Mesh
    {
        readonly List<MeshTriangle> triangles;
        internal Mesh(List<MeshTriangle> t) { triangles = t; }
        public int NumTriangles => triangles.Count;
        public MeshTriangle get_Triangle(int i) => triangles[i];
    }

    public class MeshTriangle
    {
        readonly XYZ[] vertices;
        internal MeshTriangle(params XYZ[] v) { vertices = v; }
        public XYZ get_Vertex(int i) => vertices[i];
    }

    public enum BooleanOperationsType { Intersect }

    public static class BooleanOperationsUtils
    {
        public static Solid ExecuteBooleanOperation(Solid a, Solid b, BooleanOperationsType op) => a.Intersect(b);
    }
}
