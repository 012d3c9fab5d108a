// A plain stand-in for AutoCAD's .NET API (DatabaseServices: extents, solids as boxes, tables, spatial
// filters and a few more), written for this project. No solid modeller: a solid is kept as its box.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct Extents3d
    {
        public Extents3d(Point3d min, Point3d max) { MinPoint = min; MaxPoint = max; set = true; }
        private bool set;
        public Point3d MinPoint { get; private set; }
        public Point3d MaxPoint { get; private set; }
        public void AddPoint(Point3d p)
        {
            if (!set) { MinPoint = p; MaxPoint = p; set = true; return; }
            MinPoint = new Point3d(Math.Min(MinPoint.X, p.X), Math.Min(MinPoint.Y, p.Y), Math.Min(MinPoint.Z, p.Z));
            MaxPoint = new Point3d(Math.Max(MaxPoint.X, p.X), Math.Max(MaxPoint.Y, p.Y), Math.Max(MaxPoint.Z, p.Z));
        }
        public void AddExtents(Extents3d e) { if (!e.set) return; AddPoint(e.MinPoint); AddPoint(e.MaxPoint); }
        public void Set(Point3d min, Point3d max) { MinPoint = min; MaxPoint = max; set = true; }
        public void TransformBy(Matrix3d m)
        {
            var a = MinPoint; var b = MaxPoint; set = false;
            foreach (var x in new[] { a.X, b.X }) foreach (var y in new[] { a.Y, b.Y }) foreach (var z in new[] { a.Z, b.Z }) AddPoint(new Point3d(x, y, z).TransformBy(m));
        }
        public override string ToString() => "(" + MinPoint + "," + MaxPoint + ")";
    }

    public partial struct Extents2d
    {
        public Extents2d(Point2d min, Point2d max) { MinPoint = min; MaxPoint = max; }
        public Extents2d(double x1, double y1, double x2, double y2) : this(new Point2d(x1, y1), new Point2d(x2, y2)) { }
        public Point2d MinPoint { get; }
        public Point2d MaxPoint { get; }
        public override string ToString() => "(" + MinPoint + "," + MaxPoint + ")";
    }

    public enum SubentityType { Null = 0, Face = 1, Edge = 2, Vertex = 3, Mline = 4 }

    public partial struct SubentityId
    {
        public SubentityId(SubentityType type, IntPtr index) { Type = type; IndexPtr = index; }
        public SubentityId(SubentityType type, long index) { Type = type; IndexPtr = new IntPtr(index); }
        public SubentityType Type { get; }
        public IntPtr IndexPtr { get; }
        public long Index => IndexPtr.ToInt64();
        public static SubentityId Null => new SubentityId(SubentityType.Null, 0);
    }

    public partial struct FullSubentityPath
    {
        public FullSubentityPath(ObjectId[] ids, SubentityId subentId) { this.ids = ids; SubentId = subentId; }
        private readonly ObjectId[] ids;
        public ObjectId[] GetObjectIds() => ids;
        public SubentityId SubentId { get; }
    }

    public partial struct Solid3dMassProperties
    {
        public double Volume { get; internal set; }
        public Point3d Centroid { get; internal set; }
    }

    /// <summary>A solid kept as an axis box (min and max) with a volume; transforms move its box.</summary>
    public partial class Solid3d : Entity
    {
        internal Point3d min, max; internal double volume; internal bool empty = true;
        public Solid3d() { }
        private void Box(Point3d a, Point3d b, double vol) { min = new Point3d(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Min(a.Z, b.Z)); max = new Point3d(Math.Max(a.X, b.X), Math.Max(a.Y, b.Y), Math.Max(a.Z, b.Z)); volume = vol; empty = false; }
        public void CreateBox(double x, double y, double z) => Box(new Point3d(-x / 2, -y / 2, -z / 2), new Point3d(x / 2, y / 2, z / 2), x * y * z);
        public void CreateFrustum(double height, double xRadius, double yRadius, double topXRadius)
        {
            var r = Math.Max(xRadius, topXRadius);
            Box(new Point3d(-r, -Math.Max(yRadius, topXRadius * yRadius / Math.Max(xRadius, 1e-12)), -height / 2), new Point3d(r, Math.Max(yRadius, topXRadius * yRadius / Math.Max(xRadius, 1e-12)), height / 2),
                Math.PI * height / 3 * (xRadius * yRadius + Math.Sqrt(xRadius * yRadius * topXRadius * topXRadius * yRadius / Math.Max(xRadius, 1e-12)) + topXRadius * topXRadius * yRadius / Math.Max(xRadius, 1e-12)));
        }
        /// <summary>Extrudes a region or closed curve along its normal by height.</summary>
        public void Extrude(Region region, double height, double taperAngle) => FromProfile(region.GeometricExtents, region.Area, Vector3d.ZAxis * height);
        public void CreateExtrudedSolid(Entity profile, Vector3d direction, SweepOptions options) => FromProfile(profile.GeometricExtents, ProfileArea(profile), direction);
        public void CreateSweptSolid(Entity profile, Entity path, SweepOptions options)
        {
            // along a straight path the profile sweeps into a prism
            if (path is Line straight) { CreateExtrudedSolid(profile, straight.Delta, options); return; }
            var len = path is Curve c ? c.GetDistanceAtParameter(c.EndParam) : 0;
            var pe = profile.GeometricExtents; var size = pe.MaxPoint - pe.MinPoint; var half = Math.Max(size.X, Math.Max(size.Y, size.Z)) / 2;
            var e = path.GeometricExtents;
            Box(e.MinPoint - new Vector3d(half, half, half), e.MaxPoint + new Vector3d(half, half, half), ProfileArea(profile) * len);
        }
        private static double ProfileArea(Entity e) => e is Region rg ? rg.Area : e is Curve c ? c.Area : 0;
        private void FromProfile(Extents3d e, double area, Vector3d dir)
        {
            var a = e.MinPoint; var b = e.MaxPoint;
            var lo = new Point3d(Math.Min(a.X, a.X + dir.X), Math.Min(a.Y, a.Y + dir.Y), Math.Min(a.Z, a.Z + dir.Z));
            var hi = new Point3d(Math.Max(b.X, b.X + dir.X), Math.Max(b.Y, b.Y + dir.Y), Math.Max(b.Z, b.Z + dir.Z));
            Box(lo, hi, area * dir.Length);
        }
        public void ExtrudeFaces(SubentityId[] faces, double height, double taper) { max = max + Vector3d.ZAxis * height; volume *= 1; }
        public Solid3dMassProperties MassProperties => new Solid3dMassProperties { Volume = volume, Centroid = min + (max - min) / 2 };
        public double Area => empty ? 0 : 2 * ((max.X - min.X) * (max.Y - min.Y) + (max.Y - min.Y) * (max.Z - min.Z) + (max.X - min.X) * (max.Z - min.Z));
        public bool IsNull => empty;
        public void CleanBody() { }
        /// <summary>A box holds one body: nothing to separate.</summary>
        public Solid3d[] SeparateBody() => new Solid3d[0];
        /// <summary>Union joins the boxes and adds volumes; subtract keeps this box and takes away the overlap; intersect keeps the overlap.</summary>
        public void BooleanOperation(BooleanOperationType op, Solid3d other)
        {
            var lo = new Point3d(Math.Max(min.X, other.min.X), Math.Max(min.Y, other.min.Y), Math.Max(min.Z, other.min.Z));
            var hi = new Point3d(Math.Min(max.X, other.max.X), Math.Min(max.Y, other.max.Y), Math.Min(max.Z, other.max.Z));
            var ov = hi.X > lo.X && hi.Y > lo.Y && hi.Z > lo.Z ? (hi.X - lo.X) * (hi.Y - lo.Y) * (hi.Z - lo.Z) : 0;
            var frac = Math.Min(1, ov / Math.Max(1e-300, Math.Min(volume == 0 ? 1e-300 : (max.X - min.X) * (max.Y - min.Y) * (max.Z - min.Z), (other.max.X - other.min.X) * (other.max.Y - other.min.Y) * (other.max.Z - other.min.Z))));
            switch (op)
            {
                case BooleanOperationType.BoolUnite: Box(new Point3d(Math.Min(min.X, other.min.X), Math.Min(min.Y, other.min.Y), Math.Min(min.Z, other.min.Z)), new Point3d(Math.Max(max.X, other.max.X), Math.Max(max.Y, other.max.Y), Math.Max(max.Z, other.max.Z)), volume + other.volume - ov * Math.Min(1, frac)); break;
                case BooleanOperationType.BoolSubtract: volume = Math.Max(0, volume - ov); break;
                case BooleanOperationType.BoolIntersect: if (ov > 0) Box(lo, hi, ov); else { empty = true; volume = 0; } break;
            }
            other.empty = true; other.volume = 0;
        }
        public Solid3d Slice(Plane plane, bool getNegHalfToo)
        {
            var other = (Solid3d)Clone();
            var d = plane.SignedDistanceTo(min + (max - min) / 2);
            volume /= 2; other.volume = volume;
            return getNegHalfToo ? other : null;
        }
        public void Slice(Plane plane) { volume /= 2; }
        internal override IEnumerable<Point3d> ExtentPoints() { if (!empty) { yield return min; yield return max; } }
        /// <summary>The box's faces as regions facing out: bottom, top, then the four sides.</summary>
        public override void Explode(DBObjectCollection result)
        {
            if (empty) return;
            double x0 = min.X, y0 = min.Y, z0 = min.Z, x1 = max.X, y1 = max.Y, z1 = max.Z;
            var faces = new[]
            {
                new[] { new Point3d(x0, y0, z0), new Point3d(x0, y1, z0), new Point3d(x1, y1, z0), new Point3d(x1, y0, z0) },
                new[] { new Point3d(x0, y0, z1), new Point3d(x1, y0, z1), new Point3d(x1, y1, z1), new Point3d(x0, y1, z1) },
                new[] { new Point3d(x0, y0, z0), new Point3d(x1, y0, z0), new Point3d(x1, y0, z1), new Point3d(x0, y0, z1) },
                new[] { new Point3d(x0, y1, z0), new Point3d(x0, y1, z1), new Point3d(x1, y1, z1), new Point3d(x1, y1, z0) },
                new[] { new Point3d(x0, y0, z0), new Point3d(x0, y0, z1), new Point3d(x0, y1, z1), new Point3d(x0, y1, z0) },
                new[] { new Point3d(x1, y0, z0), new Point3d(x1, y1, z0), new Point3d(x1, y1, z1), new Point3d(x1, y0, z1) },
            };
            foreach (var f in faces)
            {
                var n = (f[1] - f[0]).CrossProduct(f[2] - f[1]);
                if (n.Length < 1e-12) continue;
                n = n.GetNormal();
                var plane = new Plane(Point3d.Origin, n);
                var loop = new Polyline { Normal = n, Elevation = (f[0] - Point3d.Origin).DotProduct(n), Closed = true };
                for (int i = 0; i < 4; i++) loop.AddVertexAt(i, f[i].Convert2d(plane), 0, 0, 0);
                var r = new Region { Normal = n }; r.outer.Add(loop); r.SetPropertiesFrom(this); result.Add(r);
            }
        }
        public override void TransformBy(Matrix3d m)
        {
            var e = new Extents3d(min, max); e.TransformBy(m); var s = m.GetScale();
            min = e.MinPoint; max = e.MaxPoint; volume *= s * s * s;
        }
        internal override string Describe() => Head() + (empty ? " empty" : " box=" + min + "-" + max + " volume=" + Fmt.N(volume));
    }

    public partial class SweepOptions
    {
        public double ScaleFactor { get; set; } = 1;
        public Point3d BasePoint { get; set; }
        public bool Bank { get; set; }
        public SweepOptionsAlignOption Align { get; set; }
    }
    public enum SweepOptionsAlignOption { AlignSweepEntityToPath = 1 }
    public partial class SweepOptionsBuilder
    {
        private readonly SweepOptions o = new SweepOptions();
        public SweepOptionsBuilder() { }
        public SweepOptionsBuilder(SweepOptions s) { o = s; }
        public SweepOptionsAlignOption Align { get => o.Align; set => o.Align = value; }
        public bool Bank { get => o.Bank; set => o.Bank = value; }
        public Point3d BasePoint { get => o.BasePoint; set => o.BasePoint = value; }
        public double ScaleFactor { get => o.ScaleFactor; set => o.ScaleFactor = value; }
        public SweepOptions ToSweepOptions() => o;
    }

    // ---------- tables ----------

    public enum CellAlignment { TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9 }

    public partial class Cell
    {
        internal Cell() { }
        public string TextString { get; set; } = "";
        public double? TextHeight { get; set; }
        public CellAlignment? Alignment { get; set; }
        public object Value { get => TextString; set => TextString = Convert.ToString(value, System.Globalization.CultureInfo.InvariantCulture); }
        public ObjectId TextStyleId { get; set; }
        public double Rotation { get; set; }
        public Colors.Color ContentColor { get; set; }
        public Colors.Color BackgroundColor { get; set; }
    }

    public partial class Row
    {
        public double Height { get; set; } = 10;
    }
    public partial class Column
    {
        public double Width { get; set; } = 30;
    }
    public partial class RowsCollection : List<Row> { }
    public partial class ColumnsCollection : List<Column> { }

    public partial class CellRange
    {
        private CellRange(int r1, int c1, int r2, int c2) { TopRow = r1; LeftColumn = c1; BottomRow = r2; RightColumn = c2; }
        public static CellRange Create(Table t, int topRow, int leftColumn, int bottomRow, int rightColumn) => new CellRange(topRow, leftColumn, bottomRow, rightColumn);
        public int TopRow { get; }
        public int LeftColumn { get; }
        public int BottomRow { get; }
        public int RightColumn { get; }
    }

    public partial class CellCollection
    {
        private readonly Table t;
        internal CellCollection(Table table) { t = table; }
        public Cell this[int row, int column] => t.cells[row][column];
    }

    /// <summary>A table of text cells laid out from its position downwards.</summary>
    public partial class Table : BlockReference
    {
        internal List<List<Cell>> cells = new List<List<Cell>>();
        internal readonly List<CellRange> merged = new List<CellRange>();
        public Table() { }
        public ObjectId TableStyle { get; set; }
        public RowsCollection Rows { get; } = new RowsCollection();
        public ColumnsCollection Columns { get; } = new ColumnsCollection();
        public CellCollection Cells => new CellCollection(this);
        public int NumRows => Rows.Count;
        public int NumColumns => Columns.Count;
        public double Width => Columns.Sum(c => c.Width);
        public double Height => Rows.Sum(r => r.Height);
        public Vector3d Direction { get; set; } = Vector3d.XAxis;
        public void SetSize(int rows, int columns)
        {
            while (Rows.Count < rows) Rows.Add(new Row()); while (Rows.Count > rows) Rows.RemoveAt(Rows.Count - 1);
            while (Columns.Count < columns) Columns.Add(new Column()); while (Columns.Count > columns) Columns.RemoveAt(Columns.Count - 1);
            while (cells.Count < rows) cells.Add(new List<Cell>()); while (cells.Count > rows) cells.RemoveAt(cells.Count - 1);
            foreach (var r in cells) { while (r.Count < columns) r.Add(new Cell()); while (r.Count > columns) r.RemoveAt(r.Count - 1); }
        }
        public void SetRowHeight(double h) { foreach (var r in Rows) r.Height = h; }
        public void SetRowHeight(int row, double h) { Rows[row].Height = h; }
        public void SetColumnWidth(double w) { foreach (var c in Columns) c.Width = w; }
        public void SetColumnWidth(int col, double w) { Columns[col].Width = w; }
        public void SetTextString(int row, int col, string s) { cells[row][col].TextString = s; }
        public string TextString(int row, int col) => cells[row][col].TextString;
        public void SetTextHeight(int row, int col, double h) { cells[row][col].TextHeight = h; }
        public void SetTextHeight(double h, int rowTypes) { foreach (var r in cells) foreach (var c in r) c.TextHeight = h; }
        public void SetAlignment(int row, int col, CellAlignment a) { cells[row][col].Alignment = a; }
        public void SetAlignment(CellAlignment a, int rowTypes) { foreach (var r in cells) foreach (var c in r) c.Alignment = a; }
        public void SetTextStyle(int row, int col, ObjectId style) { cells[row][col].TextStyleId = style; }
        public void MergeCells(CellRange range) { merged.Add(range); }
        public void InsertRows(int row, double height, int rows) { for (int i = 0; i < rows; i++) { Rows.Insert(row, new Row { Height = height }); cells.Insert(row, Enumerable.Range(0, Columns.Count).Select(_ => new Cell()).ToList()); } }
        public void DeleteRows(int row, int rows) { for (int i = 0; i < rows; i++) { Rows.RemoveAt(row); cells.RemoveAt(row); } }
        public void InsertColumns(int col, double width, int cols) { for (int i = 0; i < cols; i++) { Columns.Insert(col, new Column { Width = width }); foreach (var r in cells) r.Insert(col, new Cell()); } }
        public void GenerateLayout() { }
        internal override IEnumerable<Point3d> ExtentPoints() { yield return Position; yield return Position + new Vector3d(Width, -Height, 0); }
        internal override List<Piece> Pieces() => new List<Piece>();
        public override void TransformBy(Matrix3d m) { Position = Position.TransformBy(m); }
        public override object Clone() { var c = (Table)base.Clone(); c.cells = cells.Select(r => r.Select(x => (Cell)x.GetType().GetMethod("MemberwiseClone", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(x, null)).ToList()).ToList(); return c; }
        internal override string Describe() => Head() + " at " + Position + " rows=" + NumRows + " columns=" + NumColumns + " cells=" + string.Join("|", cells.Select(r => string.Join(";", r.Select(c => c.TextString))));
    }

    /// <summary>A multiline kept as its vertices.</summary>
    public partial class Mline : Entity
    {
        internal List<Point3d> pts = new List<Point3d>();
        public int NumberOfVertices => pts.Count;
        public void AppendSegment(Point3d p) => pts.Add(p);
        public Point3d VertexAt(int i) => pts[i];
        public void MoveVertexAt(int i, Point3d p) => pts[i] = p;
        public bool IsClosed { get; set; }
        public MlineJustification Justification { get; set; }
        public double Scale { get; set; } = 1;
        public ObjectId Style { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        internal override List<Piece> Pieces() { var r = new List<Piece>(); for (int i = 0; i + 1 < pts.Count; i++) r.Add(new LinePiece(pts[i], pts[i + 1], i, i + 1)); return r; }
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < pts.Count; i++) pts[i] = pts[i].TransformBy(m); }
        internal override string Describe() => Head() + " vertices=" + string.Join(" ", pts);
    }

    public enum MlineJustification { Top = 0, Zero = 1, Bottom = 2 }

    public partial class Face : Entity
    {
        private readonly Point3d[] v = new Point3d[4];
        public Face() { }
        public Face(Point3d a, Point3d b, Point3d c, Point3d d, bool e1, bool e2, bool e3, bool e4) { v[0] = a; v[1] = b; v[2] = c; v[3] = d; }
        internal override IEnumerable<Point3d> ExtentPoints() => v;
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < 4; i++) v[i] = v[i].TransformBy(m); }
        internal override string Describe() => Head() + " vertices=" + string.Join(" ", v);
    }
}

namespace Autodesk.AutoCAD.DatabaseServices.Filters
{
    /// <summary>Clip boundaries of block references (kept, not applied to the listing).</summary>
    public partial class SpatialFilterDefinition
    {
        public SpatialFilterDefinition(Point2dCollection points, Vector3d normal, double elevation, double frontClip, double backClip, bool enabled)
        { this.points = points; Normal = normal; Elevation = elevation; FrontClip = frontClip; BackClip = backClip; Enabled = enabled; }
        private readonly Point2dCollection points;
        public Point2dCollection GetPoints() => points;
        public Vector3d Normal { get; }
        public double Elevation { get; }
        public double FrontClip { get; }
        public double BackClip { get; }
        public bool Enabled { get; }
    }

    public partial class SpatialFilter : DBObject
    {
        public SpatialFilterDefinition Definition { get; set; }
    }

    public partial class Filter : DBObject { }
}
