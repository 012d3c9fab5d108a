// A plain stand-in for AutoCAD's .NET API (DatabaseServices: fields, region area properties, lofts and
// multiline styles), written for this project.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    [Flags] public enum FieldCodeFlags { AddMarkers = 1, EvaluatedText = 2, FieldCode = 8 }
    public enum FieldEvaluationStatus { NotYetEvaluated = 1, Success = 2 }

    /// <summary>A text field. Evaluate resolves object properties (%&lt;\AcObjProp Object(%&lt;\_ObjId n&gt;%).Name&gt;%)
    /// of this drawing, a few variables (Date, Filename) and leaves other text as it is.</summary>
    public partial class Field : DBObject
    {
        private string code;
        public Field() : this("") { }
        public Field(string code) { this.code = code ?? ""; Value = Strip(this.code); }
        public Field(string code, bool textField) : this(code) { }
        public string Value { get; private set; }
        public FieldEvaluationStatus EvaluationStatus { get; private set; } = FieldEvaluationStatus.NotYetEvaluated;
        public string GetFieldCode() => code;
        public string GetFieldCode(FieldCodeFlags flags) => (flags & FieldCodeFlags.EvaluatedText) != 0 ? Value : code;
        public override string ToString() => Value;
        public int Evaluate() { Value = Eval(code); EvaluationStatus = FieldEvaluationStatus.Success; return 1; }
        public int Evaluate(int context, Database db) => Evaluate();

        private static readonly Regex objProp = new Regex(@"%<\\AcObjProp(?:\.[^ ]*)?\s+Object\(%<\\_ObjId\s+(-?\d+)>%\)\.([A-Za-z0-9_.]+)(?:\s+\\f\s+""[^""]*"")?>%");
        private static readonly Regex acVar = new Regex(@"%<\\AcVar(?:\.[^ ]*)?\s+([A-Za-z]+)(?:\s+\\f\s+""[^""]*"")?>%");
        private string Eval(string s)
        {
            s = objProp.Replace(s, m =>
            {
                var d = db ?? HostApplicationServices.WorkingDatabase;
                if (!long.TryParse(m.Groups[1].Value, out var h) || !d.objects.TryGetValue(h, out var o)) return "####";
                object v = o;
                foreach (var part in m.Groups[2].Value.Split('.'))
                {
                    var p = v?.GetType().GetProperty(part); if (p == null) return "####";
                    v = p.GetValue(v);
                }
                return v is double dv ? dv.ToString("0.####", CultureInfo.InvariantCulture) : Convert.ToString(v, CultureInfo.InvariantCulture);
            });
            s = acVar.Replace(s, m =>
            {
                var n = m.Groups[1].Value.ToUpperInvariant();
                if (n == "DATE" || n == "SAVEDATE" || n == "CREATEDATE") return DateTime.Now.ToString("d", CultureInfo.InvariantCulture);
                if (n == "FILENAME") return ApplicationServices.Application.DocumentManager.MdiActiveDocument.Name;
                return Convert.ToString(ApplicationServices.Application.GetSystemVariable(n), CultureInfo.InvariantCulture) ?? "";
            });
            return Strip(s);
        }
        private static string Strip(string s) => Regex.Replace(s, @"%<\\[^ >]*\s*|>%", "");
    }

    public partial class DBObject
    {
        internal Field field;
        /// <summary>Attaches the field: a text takes its value.</summary>
        public ObjectId SetField(Field f)
        {
            field = f;
            if (this is DBText t) t.TextString = f.Value; else if (this is MText m) m.Contents = f.Value;
            if (db != null && f.db == null) db.AddObject(f, ObjectId);
            return f.ObjectId;
        }
        public ObjectId SetField(string propertyName, Field f) => SetField(f);
        public ObjectId GetField() => field == null ? ObjectId.Null : field.ObjectId;
        public ObjectId GetField(string propertyName) => GetField();
    }

    public partial struct RegionAreaProperties
    {
        public double Area { get; internal set; }
        public double Perimeter { get; internal set; }
        public Point2d Centroid { get; internal set; }
    }

    public partial class Region
    {
        /// <summary>Area, perimeter and centroid in the plane given by origin and axes (arcs sampled).</summary>
        public RegionAreaProperties AreaProperties(ref Point3d origin, ref Vector3d xAxis, ref Vector3d yAxis)
        {
            var pl = new Plane(origin, xAxis, yAxis);
            double a = 0, cx = 0, cy = 0;
            foreach (var loop in outer.Select(p => Tuple.Create(p, 1.0)).Concat(holes.Select(p => Tuple.Create(p, -1.0))))
            {
                var pts = new List<Point2d>();
                foreach (var pc in loop.Item1.Pieces()) { int n = pc is ArcPiece ? 64 : 1; for (int k = 0; k < n; k++) { var q = pc.At(pc.P0 + (pc.P1 - pc.P0) * k / n) - origin; pts.Add(new Point2d(q.DotProduct(xAxis.GetNormal()), q.DotProduct(yAxis.GetNormal()))); } }
                double la = 0, lx = 0, ly = 0;
                for (int i = 0; i < pts.Count; i++)
                {
                    var p = pts[i]; var q = pts[(i + 1) % pts.Count]; var c = p.X * q.Y - q.X * p.Y;
                    la += c; lx += (p.X + q.X) * c; ly += (p.Y + q.Y) * c;
                }
                var sgn = Math.Sign(la) * loop.Item2;
                a += Math.Abs(la) / 2 * loop.Item2; cx += lx / 6 * sgn; cy += ly / 6 * sgn;
            }
            return new RegionAreaProperties { Area = Math.Abs(a), Perimeter = Perimeter, Centroid = a == 0 ? Point2d.Origin : new Point2d(cx / a, cy / a) };
        }
    }

    public partial class LoftOptions
    {
        public bool Closed { get; set; }
        public bool Ruled { get; set; }
    }

    public partial class Solid3d
    {
        /// <summary>The box around the cross sections (and guide and path); the volume of a prism of their mean area.</summary>
        public void CreateLoftedSolid(Entity[] crossSections, Entity[] guideCurves, Entity pathCurve, LoftOptions options)
        {
            var e = new Extents3d();
            foreach (var c in crossSections.Concat(guideCurves ?? new Entity[0]).Concat(pathCurve == null ? new Entity[0] : new[] { pathCurve })) e.AddExtents(c.GeometricExtents);
            var areas = crossSections.Select(c => c is Region r ? r.Area : c is Curve cu && cu.Closed ? cu.Area : 0).ToList();
            var h = crossSections.Length > 1 ? crossSections.First().GeometricExtents.MinPoint.DistanceTo(crossSections.Last().GeometricExtents.MinPoint) : 0;
            min = e.MinPoint; max = e.MaxPoint; volume = (areas.Count == 0 ? 0 : areas.Average()) * h; empty = false;
        }
    }

    public partial class MlineStyleElement
    {
        public MlineStyleElement(double offset, Colors.Color color, ObjectId linetype) { Offset = offset; Color = color; LinetypeId = linetype; }
        public double Offset { get; set; }
        public Colors.Color Color { get; set; }
        public ObjectId LinetypeId { get; set; }
    }

    public partial class MlineStyle : DBObject
    {
        public string Name { get; set; } = "";
        public string Description { get; set; } = "";
        public List<MlineStyleElement> Elements { get; } = new List<MlineStyleElement>();
        public bool Filled { get; set; }
        public Colors.Color FillColor { get; set; }
        public double StartAngle { get; set; } = Math.PI / 2;
        public double EndAngle { get; set; } = Math.PI / 2;
        public bool StartSquareCap { get; set; }
        public bool EndSquareCap { get; set; }
    }
}
