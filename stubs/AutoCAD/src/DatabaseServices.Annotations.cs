// A plain stand-in for AutoCAD's .NET API (DatabaseServices: texts, blocks and attributes, dimensions,
// hatches, leaders, regions), written for this project. Geometry is kept, nothing is rendered.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum TextHorizontalMode { TextLeft = 0, TextCenter = 1, TextRight = 2, TextAlign = 3, TextMid = 4, TextFit = 5 }
    public enum TextVerticalMode { TextBase = 0, TextBottom = 1, TextVerticalMid = 2, TextTop = 3 }
    public enum AttachmentPoint
    {
        TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7,
        BottomCenter = 8, BottomRight = 9, BaseAlign = 13, BaseFit = 17, MiddleMid = 23
    }
    public enum FlowDirection { LeftToRight = 1, RightToLeft = 2, TopToBottom = 3, BottomToTop = 4 }

    public partial class DBText : Entity
    {
        internal ObjectId textStyleId;
        public DBText() { }
        public Point3d Position { get; set; }
        public Point3d AlignmentPoint { get; set; }
        public string TextString { get; set; } = "";
        public double Height { get; set; } = 2.5;
        public double Rotation { get; set; }
        public double WidthFactor { get; set; } = 1;
        public double Oblique { get; set; }
        public double Thickness { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public bool IsMirroredInX { get; set; }
        public bool IsMirroredInY { get; set; }
        public bool IsDefaultAlignment => HorizontalMode == TextHorizontalMode.TextLeft && VerticalMode == TextVerticalMode.TextBase;
        public TextHorizontalMode HorizontalMode { get; set; }
        public TextVerticalMode VerticalMode { get; set; }
        public ObjectId TextStyleId { get => textStyleId; set => textStyleId = value; }
        public string TextStyleName { get => (textStyleId.obj as TextStyleTableRecord)?.Name ?? "Standard"; }
        public AttachmentPoint Justify
        {
            get => Justification();
            set => SetJustify(value);
        }
        private AttachmentPoint Justification()
        {
            int row = VerticalMode == TextVerticalMode.TextTop ? 0 : VerticalMode == TextVerticalMode.TextVerticalMid ? 1 : VerticalMode == TextVerticalMode.TextBottom ? 2 : 3;
            int col = HorizontalMode == TextHorizontalMode.TextCenter || HorizontalMode == TextHorizontalMode.TextMid ? 1 : HorizontalMode == TextHorizontalMode.TextRight ? 2 : 0;
            if (HorizontalMode == TextHorizontalMode.TextMid) return AttachmentPoint.MiddleMid;
            if (HorizontalMode == TextHorizontalMode.TextAlign) return AttachmentPoint.BaseAlign;
            if (HorizontalMode == TextHorizontalMode.TextFit) return AttachmentPoint.BaseFit;
            return (AttachmentPoint)(row * 3 + col + 1);
        }
        private void SetJustify(AttachmentPoint a)
        {
            int i = (int)a;
            if (i >= 1 && i <= 12)
            {
                int row = (i - 1) / 3, col = (i - 1) % 3;
                VerticalMode = row == 0 ? TextVerticalMode.TextTop : row == 1 ? TextVerticalMode.TextVerticalMid : row == 2 ? TextVerticalMode.TextBottom : TextVerticalMode.TextBase;
                HorizontalMode = col == 0 ? TextHorizontalMode.TextLeft : col == 1 ? TextHorizontalMode.TextCenter : TextHorizontalMode.TextRight;
            }
            else if (a == AttachmentPoint.MiddleMid) { HorizontalMode = TextHorizontalMode.TextMid; VerticalMode = TextVerticalMode.TextBase; }
            else if (a == AttachmentPoint.BaseAlign) { HorizontalMode = TextHorizontalMode.TextAlign; VerticalMode = TextVerticalMode.TextBase; }
            else if (a == AttachmentPoint.BaseFit) { HorizontalMode = TextHorizontalMode.TextFit; VerticalMode = TextVerticalMode.TextBase; }
        }
        /// <summary>Places the text's position from its alignment point, as a plain estimate of the text's width.</summary>
        public void AdjustAlignment(Database db)
        {
            if (IsDefaultAlignment) { AlignmentPoint = Position; return; }
            var w = EstimatedWidth(); var h = Height;
            double dx = HorizontalMode == TextHorizontalMode.TextLeft ? 0 : HorizontalMode == TextHorizontalMode.TextRight ? -w : -w / 2;
            double dy = VerticalMode == TextVerticalMode.TextTop ? -h : VerticalMode == TextVerticalMode.TextVerticalMid || HorizontalMode == TextHorizontalMode.TextMid ? -h / 2 : 0;
            var v = new Vector3d(dx, dy, 0).RotateBy(Rotation, Normal);
            Position = AlignmentPoint + v;
        }
        internal double EstimatedWidth() => (TextString ?? "").Length * Height * WidthFactor * 0.8;
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            var x = new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0); var y = new Vector3d(-Math.Sin(Rotation), Math.Cos(Rotation), 0);
            var w = EstimatedWidth();
            yield return Position; yield return Position + x * w; yield return Position + y * Height; yield return Position + x * w + y * Height;
        }
        internal override List<Piece> Pieces()
        {
            var p = ExtentPoints().ToArray();
            return new List<Piece> { new LinePiece(p[0], p[1], 0, 1), new LinePiece(p[1], p[3], 1, 2), new LinePiece(p[3], p[2], 2, 3), new LinePiece(p[2], p[0], 3, 4) };
        }
        internal override bool Extendable(int count, int index) => false;
        public override void TransformBy(Matrix3d m)
        {
            var dir = new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0).TransformBy(m);
            var up = new Vector3d(-Math.Sin(Rotation), Math.Cos(Rotation), 0).TransformBy(m);
            Height *= up.Length;
            Position = Position.TransformBy(m); AlignmentPoint = AlignmentPoint.TransformBy(m);
            var a = Math.Atan2(dir.Y, dir.X); Rotation = a < 0 ? a + 2 * Math.PI : a;
        }
        public string getTextWithFieldCodes() => TextString;
        internal override string Describe() => Head() + " at " + Position + " height=" + Fmt.N(Height) + (Rotation != 0 ? " rotation=" + Fmt.N(Rotation) : "") + " text=\"" + TextString + "\"";
    }

    public partial class MText : Entity
    {
        internal ObjectId textStyleId;
        public MText() { }
        public Point3d Location { get; set; }
        public string Contents { get; set; } = "";
        public string Text => Plain(Contents);
        public double TextHeight { get; set; } = 2.5;
        public double Height { get; set; }
        public double Width { get; set; }
        public double Rotation { get; set; }
        public double LineSpacingFactor { get; set; } = 1;
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public Vector3d Direction { get => new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0); set { var a = Math.Atan2(value.Y, value.X); Rotation = a; } }
        public AttachmentPoint Attachment { get; set; } = AttachmentPoint.TopLeft;
        public FlowDirection FlowDirection { get; set; } = FlowDirection.LeftToRight;
        public ObjectId TextStyleId { get => textStyleId; set => textStyleId = value; }
        public string TextStyleName => (textStyleId.obj as TextStyleTableRecord)?.Name ?? "Standard";
        public double ActualHeight => Text.Split('\n').Length * TextHeight * 1.667 * LineSpacingFactor;
        public double ActualWidth => Text.Split('\n').Max(l => l.Length) * TextHeight * 0.8;
        public static string Plain(string s)
        {
            // strip the common formatting codes: \P paragraphs, {\..;} groups, \~ and escapes
            if (s == null) return "";
            var r = System.Text.RegularExpressions.Regex.Replace(s, @"\\[ACcFfHhQqTtWw][^;]*;", "");
            r = r.Replace("\\P", "\n").Replace("\\~", " ").Replace("{", "").Replace("}", "").Replace("\\L", "").Replace("\\l", "").Replace("\\O", "").Replace("\\o", "");
            return r;
        }
        internal override IEnumerable<Point3d> ExtentPoints()
        {
            var w = Width > 0 ? Width : ActualWidth; var h = ActualHeight;
            int i = (int)Attachment; int row = (i - 1) / 3, col = (i - 1) % 3;
            var x0 = -w * col / 2.0; var y0 = h * row / 2.0;
            var m = Matrix3d.Rotation(Rotation, Normal, Location);
            yield return (Location + new Vector3d(x0, y0, 0)).TransformBy(m);
            yield return (Location + new Vector3d(x0 + w, y0 - h, 0)).TransformBy(m);
        }
        public override void TransformBy(Matrix3d m)
        {
            var d = Direction.TransformBy(m); TextHeight *= d.Length; Width *= d.Length;
            Location = Location.TransformBy(m); Rotation = Math.Atan2(d.Y, d.X);
        }
        public override void Explode(DBObjectCollection result)
        {
            var lines = Text.Split('\n');
            for (int i = 0; i < lines.Length; i++)
            {
                var t = new DBText { TextString = lines[i], Height = TextHeight, Rotation = Rotation, Position = Location + new Vector3d(0, -TextHeight * (1 + i * 1.667), 0), textStyleId = textStyleId };
                t.SetPropertiesFrom(this); result.Add(t);
            }
        }
        internal override string Describe() => Head() + " at " + Location + " height=" + Fmt.N(TextHeight) + " text=\"" + Text.Replace("\n", "\\n") + "\"";
    }

    public partial class AttributeDefinition : DBText
    {
        public AttributeDefinition() { }
        public AttributeDefinition(Point3d position, string text, string tag, string prompt, ObjectId style)
        { Position = position; TextString = text; Tag = tag; Prompt = prompt; textStyleId = style; }
        public string Tag { get; set; } = "";
        public string Prompt { get; set; } = "";
        public bool Constant { get; set; }
        public bool Invisible { get; set; }
        public bool Preset { get; set; }
        internal override string Describe() => Head() + " tag=" + Tag + " at " + Position + " default=\"" + TextString + "\"";
    }

    public partial class AttributeReference : DBText
    {
        public AttributeReference() { }
        public AttributeReference(Point3d position, string text, string tag, ObjectId style) { Position = position; TextString = text; Tag = tag; textStyleId = style; }
        public string Tag { get; set; } = "";
        public bool Invisible { get; set; }
        public bool IsConstant { get; set; }
        public bool IsMTextAttribute { get; set; }
        public void SetAttributeFromBlock(Matrix3d blockTransform) { TransformBy(blockTransform); }
        public void SetAttributeFromBlock(AttributeDefinition def, Matrix3d blockTransform)
        {
            Tag = def.Tag; TextString = def.TextString; Position = def.Position; AlignmentPoint = def.AlignmentPoint; Height = def.Height;
            Rotation = def.Rotation; WidthFactor = def.WidthFactor; HorizontalMode = def.HorizontalMode; VerticalMode = def.VerticalMode;
            textStyleId = def.textStyleId; Invisible = def.Invisible; IsConstant = def.Constant; SetPropertiesFrom(def);
            TransformBy(blockTransform);
        }
        internal override string Describe() => Head() + " tag=" + Tag + " at " + Position + " text=\"" + TextString + "\"";
    }

    public partial class AttributeCollection : IEnumerable
    {
        private readonly BlockReference owner;
        internal AttributeCollection(BlockReference b) { owner = b; }
        public int Count => owner.atts.Count(i => !i.IsErased);
        public ObjectId this[int i] => owner.atts.Where(x => !x.IsErased).ElementAt(i);
        public ObjectId AppendAttribute(AttributeReference a)
        {
            var db = owner.db ?? throw new Runtime.Exception(ErrorStatus.NoDatabase, "block reference not in a database");
            var id = db.AddObject(a, owner.ObjectId);
            if (a.layerId.IsNull) a.SetDatabaseDefaults(db);
            owner.atts.Add(id);
            return id;
        }
        public IEnumerator GetEnumerator() => owner.atts.Where(i => !i.IsErased).ToList().GetEnumerator();
    }

    public partial class BlockReference : Entity, IOwner
    {
        internal ObjectId blockTableRecord;
        internal List<ObjectId> atts = new List<ObjectId>();
        public BlockReference() { }
        public BlockReference(Point3d position, ObjectId blockTableRecord) { Position = position; this.blockTableRecord = blockTableRecord; }
        public Point3d Position { get; set; }
        public double Rotation { get; set; }
        public Scale3d ScaleFactors { get; set; } = new Scale3d(1);
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public ObjectId BlockTableRecord { get => blockTableRecord; set => blockTableRecord = value; }
        public ObjectId DynamicBlockTableRecord => blockTableRecord;
        public string Name => (blockTableRecord.obj as BlockTableRecord)?.Name ?? "";
        public bool IsDynamicBlock => (blockTableRecord.obj as BlockTableRecord)?.IsDynamicBlock == true;
        private DynamicBlockReferencePropertyCollection dyn;
        /// <summary>The dynamic properties its block declares (drawing line dynprop), each reference with its own values.</summary>
        public DynamicBlockReferencePropertyCollection DynamicBlockReferencePropertyCollection => dyn ?? (dyn = Props((blockTableRecord.obj as BlockTableRecord)?.dynProps));
        private static DynamicBlockReferencePropertyCollection Props(IEnumerable<DynamicBlockReferenceProperty> from)
        {
            var c = new DynamicBlockReferencePropertyCollection();
            if (from != null) c.AddRange(from.Select(p => new DynamicBlockReferenceProperty { PropertyName = p.PropertyName, Value = p.Value, Show = true, UnitsType = p.UnitsType }));
            return c;
        }
        public AttributeCollection AttributeCollection => new AttributeCollection(this);
        public Matrix3d BlockTransform
        {
            get
            {
                var origin = (blockTableRecord.obj as BlockTableRecord)?.Origin ?? Point3d.Origin;
                var s = ScaleFactors;
                var scale = new Matrix3d(new double[] { s.X, 0, 0, 0, 0, s.Y, 0, 0, 0, 0, s.Z, 0, 0, 0, 0, 1 });
                return Matrix3d.Displacement(Position.GetAsVector()) * Matrix3d.Rotation(Rotation, Normal, Point3d.Origin) * scale * Matrix3d.Displacement(origin.GetAsVector().Negate());
            }
            set
            {
                var o = value.CoordinateSystem3d;
                Position = o.Origin; Rotation = Math.Atan2(o.Xaxis.Y, o.Xaxis.X);
                var sx = o.Xaxis.Length; var sy = o.Yaxis.Length; if (value.Determinant < 0) sy = -sy;
                ScaleFactors = new Scale3d(sx, sy, ScaleFactors.Z);
            }
        }
        internal override void OnAppended() { }
        internal IEnumerable<Entity> Exploded()
        {
            var btr = blockTableRecord.obj as BlockTableRecord; if (btr == null) yield break;
            var m = BlockTransform;
            foreach (var id in btr)
            {
                if (!(id.obj is Entity e) || e is AttributeDefinition) continue;
                var c = (Entity)e.Clone(); c.TransformBy(m);
                if (e.layerId.obj is LayerTableRecord l && l.Name == "0") c.layerId = layerId;
                if (e.color.IsByBlock) c.color = color;
                yield return c;
            }
        }
        internal override List<Piece> Pieces() => Exploded().SelectMany(e => e.Pieces()).ToList();
        internal override bool Extendable(int count, int index) => false;
        internal override IEnumerable<Point3d> ExtentPoints() => Exploded().SelectMany(e => e.ExtentPoints()).Concat(atts.Where(a => !a.IsErased).Select(a => a.obj).OfType<Entity>().SelectMany(a => a.ExtentPoints()));
        public override void Explode(DBObjectCollection result) { foreach (var e in Exploded()) result.Add(e); }
        public void ExplodeToOwnerSpace()
        {
            var owner = ownerId.obj as BlockTableRecord; if (owner == null) return;
            foreach (var e in Exploded()) { owner.AppendEntity(e); db?.TransactionManager.TopTransaction?.NoteNew(e); }
        }
        public override void TransformBy(Matrix3d m)
        {
            BlockTransform = m * Matrix3d.Displacement(Position.GetAsVector()) * Matrix3d.Rotation(Rotation, Normal, Point3d.Origin) *
                new Matrix3d(new double[] { ScaleFactors.X, 0, 0, 0, 0, ScaleFactors.Y, 0, 0, 0, 0, ScaleFactors.Z, 0, 0, 0, 0, 1 });
            foreach (var a in atts) (a.obj as Entity)?.TransformBy(m);
        }
        public override void Erase(bool erasing) { base.Erase(erasing); foreach (var a in atts) if (a.obj != null) a.obj.erased = erasing; }
        void IOwner.Release(DBObject o) => atts.Remove(new ObjectId(o));
        void IOwner.Replace(DBObject old, DBObject now) { var i = atts.IndexOf(new ObjectId(old)); if (i >= 0) atts[i] = new ObjectId(now); }
        public override object Clone() { var c = (BlockReference)base.Clone(); c.atts = new List<ObjectId>(); c.dyn = dyn == null ? null : Props(dyn); return c; }
        internal override string Describe()
        {
            var s = Head() + " block=" + Name + " at " + Position + (Rotation != 0 ? " rotation=" + Fmt.N(Rotation) : "") + (ScaleFactors.X != 1 || ScaleFactors.Y != 1 ? " scale=" + ScaleFactors : "");
            foreach (var a in atts) if (a.obj is AttributeReference r && !r.erased) s += " " + r.Tag + "=\"" + r.TextString + "\"";
            return s;
        }
    }

    public enum DynamicBlockReferencePropertyUnitsType { NoUnits = 0, Angular = 1, Distance = 2, Area = 3 }
    public partial class DynamicBlockReferencePropertyCollection : List<DynamicBlockReferenceProperty> { }
    public partial class DynamicBlockReferenceProperty
    {
        public string PropertyName { get; set; }
        public object Value { get; set; }
        public bool ReadOnly { get; set; }
        public bool Show { get; set; }
        public string Description { get; set; }
        public DynamicBlockReferencePropertyUnitsType UnitsType { get; set; }
        public object[] GetAllowedValues() => new object[0];
    }

    // ---------- dimensions ----------

    public abstract partial class Dimension : Entity
    {
        internal ObjectId dimStyleId;
        public ObjectId DimensionStyle { get => dimStyleId; set => dimStyleId = value; }
        public string DimensionStyleName { get => (dimStyleId.obj as DimStyleTableRecord)?.Name ?? "Standard"; set { var d = db ?? HostApplicationServices.WorkingDatabase; dimStyleId = ((DimStyleTable)d.DimStyleTableId.obj)[value]; } }
        public string DimensionText { get; set; } = "";
        public Point3d TextPosition { get; set; }
        public bool UsingDefaultTextPosition { get; set; } = true;
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Elevation { get; set; }
        public ObjectId DimBlockId { get; set; }
        public string Prefix { get; set; } = "";
        public string Suffix { get; set; } = "";
        public abstract double Measurement { get; }
        public void GenerateLayout() { }
        public void RecomputeDimensionBlock(bool forceUpdate) { }
        public void SetDimstyleData(DimStyleTableRecord r) { dimStyleId = r.ObjectId; }
        internal string TextShown => string.IsNullOrEmpty(DimensionText) || DimensionText == "<>" ? Prefix + Fmt.N(Measurement * Dimlfac) + Suffix : DimensionText.Replace("<>", Fmt.N(Measurement * Dimlfac));
        internal override string Describe() => Head() + " style=" + DimensionStyleName + " measurement=" + Fmt.N(Measurement) + " text=\"" + TextShown + "\"" + DimPoints();
        internal virtual string DimPoints() => "";
        public override void Explode(DBObjectCollection result)
        {
            foreach (var p in Pieces()) if (p is LinePiece l) { var e = new Line(l.A, l.B); e.SetPropertiesFrom(this); result.Add(e); }
            var t = new MText { Contents = TextShown, Location = TextPosition, TextHeight = Dimtxt * Dimscale, Attachment = AttachmentPoint.MiddleCenter };
            t.SetPropertiesFrom(this); result.Add(t);
        }
    }

    /// <summary>The points that rotated and aligned dimensions share: two extension line points and the dimension line point.</summary>
    public abstract partial class TwoLineDimension : Dimension
    {
        public Point3d XLine1Point { get; set; }
        public Point3d XLine2Point { get; set; }
        public Point3d DimLinePoint { get; set; }
        public double Oblique { get; set; }
        internal void Set(Point3d x1, Point3d x2, Point3d line, string text, ObjectId style) { XLine1Point = x1; XLine2Point = x2; DimLinePoint = line; DimensionText = text ?? ""; dimStyleId = style; }
        /// <summary>The unit direction the dimension measures along.</summary>
        internal abstract Vector3d Along { get; }
        public override double Measurement => Math.Abs((XLine2Point - XLine1Point).DotProduct(Along));
        private Point3d Foot(Point3d p) => DimLinePoint + Along * (p - DimLinePoint).DotProduct(Along);
        internal override List<Piece> Pieces()
        {
            var a = Foot(XLine1Point); var b = Foot(XLine2Point);
            return new List<Piece> { new LinePiece(a, b, 0, 1), new LinePiece(XLine1Point, a, 1, 2), new LinePiece(XLine2Point, b, 2, 3) };
        }
        internal override bool Extendable(int count, int index) => false;
        public override void TransformBy(Matrix3d m) { XLine1Point = XLine1Point.TransformBy(m); XLine2Point = XLine2Point.TransformBy(m); DimLinePoint = DimLinePoint.TransformBy(m); TextPosition = TextPosition.TransformBy(m); }
        internal override string DimPoints() => " from " + XLine1Point + " to " + XLine2Point + " line=" + DimLinePoint;
    }

    public partial class RotatedDimension : TwoLineDimension
    {
        public RotatedDimension() { }
        public RotatedDimension(double rotation, Point3d xLine1Point, Point3d xLine2Point, Point3d dimLinePoint, string dimText, ObjectId dimStyle)
        { Rotation = rotation; Set(xLine1Point, xLine2Point, dimLinePoint, dimText, dimStyle); }
        public double Rotation { get; set; }
        internal override Vector3d Along => new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0);
        public override void TransformBy(Matrix3d m) { var d = Along.TransformBy(m); base.TransformBy(m); Rotation = Math.Atan2(d.Y, d.X); }
    }

    public partial class AlignedDimension : TwoLineDimension
    {
        public AlignedDimension() { }
        public AlignedDimension(Point3d xLine1Point, Point3d xLine2Point, Point3d dimLinePoint, string dimText, ObjectId dimStyle)
        { Set(xLine1Point, xLine2Point, dimLinePoint, dimText, dimStyle); }
        internal override Vector3d Along => (XLine2Point - XLine1Point).GetNormal();
    }

    public partial class RadialDimension : Dimension
    {
        public RadialDimension() { }
        public RadialDimension(Point3d center, Point3d chordPoint, double leaderLength, string dimText, ObjectId dimStyle)
        { Center = center; ChordPoint = chordPoint; LeaderLength = leaderLength; DimensionText = dimText ?? ""; dimStyleId = dimStyle; }
        public Point3d Center { get; set; }
        public Point3d ChordPoint { get; set; }
        public double LeaderLength { get; set; }
        public override double Measurement => Center.DistanceTo(ChordPoint);
        internal override List<Piece> Pieces() => new List<Piece> { new LinePiece(Center, ChordPoint, 0, 1) };
        public override void TransformBy(Matrix3d m) { Center = Center.TransformBy(m); ChordPoint = ChordPoint.TransformBy(m); TextPosition = TextPosition.TransformBy(m); }
        internal override string DimPoints() => " center=" + Center + " chord=" + ChordPoint;
    }

    public partial class DiametricDimension : Dimension
    {
        public DiametricDimension() { }
        public DiametricDimension(Point3d chordPoint, Point3d farChordPoint, double leaderLength, string dimText, ObjectId dimStyle)
        { ChordPoint = chordPoint; FarChordPoint = farChordPoint; LeaderLength = leaderLength; DimensionText = dimText ?? ""; dimStyleId = dimStyle; }
        public Point3d ChordPoint { get; set; }
        public Point3d FarChordPoint { get; set; }
        public double LeaderLength { get; set; }
        public override double Measurement => ChordPoint.DistanceTo(FarChordPoint);
        internal override List<Piece> Pieces() => new List<Piece> { new LinePiece(ChordPoint, FarChordPoint, 0, 1) };
        public override void TransformBy(Matrix3d m) { ChordPoint = ChordPoint.TransformBy(m); FarChordPoint = FarChordPoint.TransformBy(m); TextPosition = TextPosition.TransformBy(m); }
    }

    public partial class ArcDimension : Dimension
    {
        public ArcDimension(Point3d center, Point3d xLine1Point, Point3d xLine2Point, Point3d arcPoint, string dimText, ObjectId dimStyle)
        { Center = center; XLine1Point = xLine1Point; XLine2Point = xLine2Point; ArcPoint = arcPoint; DimensionText = dimText ?? ""; dimStyleId = dimStyle; }
        public Point3d Center { get; set; }
        public Point3d XLine1Point { get; set; }
        public Point3d XLine2Point { get; set; }
        public Point3d ArcPoint { get; set; }
        /// <summary>The length of the arc from XLine1Point to XLine2Point that holds ArcPoint's direction.</summary>
        public override double Measurement
        {
            get { var a = XLine1Point - Center; var s = a.GetAngleTo(XLine2Point - Center, Normal); return (a.GetAngleTo(ArcPoint - Center, Normal) <= s ? s : 2 * Math.PI - s) * a.Length; }
        }
        public override void TransformBy(Matrix3d m) { Center = Center.TransformBy(m); XLine1Point = XLine1Point.TransformBy(m); XLine2Point = XLine2Point.TransformBy(m); ArcPoint = ArcPoint.TransformBy(m); }
    }

    public partial class LineAngularDimension2 : Dimension
    {
        public LineAngularDimension2() { }
        public LineAngularDimension2(Point3d xLine1Start, Point3d xLine1End, Point3d xLine2Start, Point3d xLine2End, Point3d arcPoint, string dimText, ObjectId dimStyle)
        { XLine1Start = xLine1Start; XLine1End = xLine1End; XLine2Start = xLine2Start; XLine2End = xLine2End; ArcPoint = arcPoint; DimensionText = dimText ?? ""; dimStyleId = dimStyle; }
        public Point3d XLine1Start { get; set; }
        public Point3d XLine1End { get; set; }
        public Point3d XLine2Start { get; set; }
        public Point3d XLine2End { get; set; }
        public Point3d ArcPoint { get; set; }
        public override double Measurement => (XLine1End - XLine1Start).GetAngleTo(XLine2End - XLine2Start);
        public override void TransformBy(Matrix3d m) { XLine1Start = XLine1Start.TransformBy(m); XLine1End = XLine1End.TransformBy(m); XLine2Start = XLine2Start.TransformBy(m); XLine2End = XLine2End.TransformBy(m); ArcPoint = ArcPoint.TransformBy(m); }
    }

    public partial class Point3AngularDimension : Dimension
    {
        public Point3AngularDimension() { }
        public Point3AngularDimension(Point3d centerPoint, Point3d xLine1Point, Point3d xLine2Point, Point3d arcPoint, string dimText, ObjectId dimStyle)
        { CenterPoint = centerPoint; XLine1Point = xLine1Point; XLine2Point = xLine2Point; ArcPoint = arcPoint; DimensionText = dimText ?? ""; dimStyleId = dimStyle; }
        public Point3d CenterPoint { get; set; }
        public Point3d XLine1Point { get; set; }
        public Point3d XLine2Point { get; set; }
        public Point3d ArcPoint { get; set; }
        public override double Measurement => (XLine1Point - CenterPoint).GetAngleTo(XLine2Point - CenterPoint);
        public override void TransformBy(Matrix3d m) { CenterPoint = CenterPoint.TransformBy(m); XLine1Point = XLine1Point.TransformBy(m); XLine2Point = XLine2Point.TransformBy(m); ArcPoint = ArcPoint.TransformBy(m); }
    }

    public partial class OrdinateDimension : Dimension
    {
        public OrdinateDimension() { }
        public OrdinateDimension(bool useXAxis, Point3d definingPoint, Point3d leaderEndPoint, string dimText, ObjectId dimStyle)
        { UsingXAxis = useXAxis; DefiningPoint = definingPoint; LeaderEndPoint = leaderEndPoint; DimensionText = dimText ?? ""; dimStyleId = dimStyle; }
        public bool UsingXAxis { get; set; }
        public Point3d DefiningPoint { get; set; }
        public Point3d LeaderEndPoint { get; set; }
        public Point3d Origin { get; set; }
        public override double Measurement => UsingXAxis ? DefiningPoint.X - Origin.X : DefiningPoint.Y - Origin.Y;
        public override void TransformBy(Matrix3d m) { DefiningPoint = DefiningPoint.TransformBy(m); LeaderEndPoint = LeaderEndPoint.TransformBy(m); }
    }

    // ---------- hatches ----------

    public enum HatchPatternType { UserDefined = 0, PreDefined = 1 }
    [Flags] public enum HatchLoopTypes { Default = 0, External = 1, Polyline = 2, Derived = 4, Textbox = 8, Outermost = 16, Duplicate = 256 }

    public partial struct BulgeVertex
    {
        public BulgeVertex(Point2d vertex, double bulge) { Vertex = vertex; Bulge = bulge; }
        public Point2d Vertex { get; set; }
        public double Bulge { get; set; }
    }
    public partial class BulgeVertexCollection : System.Collections.ObjectModel.Collection<BulgeVertex> { }

    public partial class HatchLoop
    {
        public HatchLoop() { }
        public HatchLoop(HatchLoopTypes t) { LoopType = t; }
        public HatchLoopTypes LoopType { get; set; }
        public bool IsPolyline => Polyline.Count > 0;
        public BulgeVertexCollection Polyline { get; } = new BulgeVertexCollection();
        public Curve2dCollection Curves { get; } = new Curve2dCollection();
        internal Polyline AsPolyline()
        {
            var p = new Polyline { Closed = true };
            if (IsPolyline) { int i = 0; foreach (var bv in Polyline) p.AddVertexAt(i++, bv.Vertex, bv.Bulge, 0, 0); }
            else
            {
                int i = 0;
                foreach (var c in Curves)
                {
                    if (c is LineSegment2d l) p.AddVertexAt(i++, l.StartPoint, 0, 0, 0);
                    else if (c is CircularArc2d a)
                    {
                        var sweep = a.EndAngle - a.StartAngle;
                        p.AddVertexAt(i++, a.StartPoint, Math.Tan(sweep / 4) * (a.IsClockWise ? -1 : 1), 0, 0);
                    }
                }
            }
            if (p.NumberOfVertices > 1 && p.GetPoint2dAt(0).IsEqualTo(p.GetPoint2dAt(p.NumberOfVertices - 1))) p.RemoveVertexAt(p.NumberOfVertices - 1);
            return p;
        }
    }

    public partial class Hatch : Entity
    {
        internal List<HatchLoop> loops = new List<HatchLoop>();
        public string PatternName { get; private set; } = "";
        public HatchPatternType PatternType { get; private set; }
        public double PatternScale { get; set; } = 1;
        public double PatternAngle { get; set; }
        public double PatternSpace { get; set; } = 1;
        public bool Associative { get; set; }
        public Color BackgroundColor { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public double Elevation { get; set; }
        public Point2d Origin { get; set; }
        public int NumberOfLoops => loops.Count;
        public Plane GetPlane() => new Plane(Point3d.Origin + Normal * Elevation, Normal);
        public void SetHatchPattern(HatchPatternType type, string name) { PatternType = type; PatternName = name; }
        public void AppendLoop(HatchLoopTypes type, ObjectIdCollection ids)
        {
            // a loop from closed boundary curves: their vertices as a polyline loop
            var loop = new HatchLoop(type);
            foreach (ObjectId id in ids)
            {
                if (!(id.obj is Curve c)) continue;
                if (c is Polyline pl) { for (int i = 0; i < pl.NumberOfVertices; i++) loop.Polyline.Add(new BulgeVertex(pl.GetPoint2dAt(i), pl.GetBulgeAt(i))); }
                else if (c is Circle ci) { loop.Polyline.Add(new BulgeVertex(new Point2d(ci.Center.X - ci.Radius, ci.Center.Y), 1)); loop.Polyline.Add(new BulgeVertex(new Point2d(ci.Center.X + ci.Radius, ci.Center.Y), 1)); }
                else foreach (var p in c.Pieces()) { var a = p.At(p.P0); loop.Polyline.Add(new BulgeVertex(new Point2d(a.X, a.Y), p is ArcPiece ap ? Math.Tan(ap.Sweep / 4) : 0)); }
            }
            loops.Add(loop);
        }
        public void AppendLoop(HatchLoopTypes type, Curve2dCollection edges, IntegerCollection edgeTypes) { var l = new HatchLoop(type); foreach (var c in edges) l.Curves.Add(c); loops.Add(l); }
        public void AppendLoop(HatchLoopTypes type, Point2dCollection vertices, DoubleCollection bulges)
        {
            var l = new HatchLoop(type);
            for (int i = 0; i < vertices.Count; i++) l.Polyline.Add(new BulgeVertex(vertices[i], bulges != null && i < bulges.Count ? bulges[i] : 0));
            loops.Add(l);
        }
        public void AppendLoop(HatchLoop loop) { loops.Add(loop); }
        public void RemoveLoopAt(int i) => loops.RemoveAt(i);
        public HatchLoop GetLoopAt(int i) => loops[i];
        public void EvaluateHatch(bool underEstimateNumLines) { }
        /// <summary>Outer loops add, inner loops take away.</summary>
        public double Area
        {
            get
            {
                double a = 0;
                foreach (var l in loops) { var p = l.AsPolyline(); if (p.NumberOfVertices < 3 && !(p.NumberOfVertices == 2 && p.HasBulges)) continue; var s = p.Area; a += (l.LoopType & (HatchLoopTypes.External | HatchLoopTypes.Outermost)) != 0 || loops.Count == 1 ? s : -s; }
                return Math.Abs(a);
            }
        }
        internal override List<Piece> Pieces() => loops.SelectMany(l => { var p = l.AsPolyline(); return p.NumberOfVertices > 1 ? p.Pieces() : new List<Piece>(); }).ToList();
        internal override bool Extendable(int count, int index) => false;
        public override void TransformBy(Matrix3d m)
        {
            foreach (var l in loops)
            {
                var p = l.AsPolyline(); p.TransformBy(m);
                l.Polyline.Clear(); l.Curves.Clear();
                for (int i = 0; i < p.NumberOfVertices; i++) l.Polyline.Add(new BulgeVertex(p.GetPoint2dAt(i), p.GetBulgeAt(i)));
            }
            PatternScale *= m.GetScale();
        }
        public override object Clone()
        {
            var c = (Hatch)base.Clone();
            c.loops = loops.Select(l => { var n = new HatchLoop(l.LoopType); foreach (var v in l.Polyline) n.Polyline.Add(v); foreach (var cv in l.Curves) n.Curves.Add(cv); return n; }).ToList();
            return c;
        }
        internal override string Describe() => Head() + " pattern=" + PatternName + " scale=" + Fmt.N(PatternScale) + " loops=" + loops.Count + " area=" + Fmt.N(Area);
    }

    // ---------- leaders ----------

    public partial class Leader : Curve
    {
        internal List<Point3d> pts = new List<Point3d>();
        internal ObjectId dimStyleId;
        public int NumVertices => pts.Count;
        public int AppendVertex(Point3d p) { pts.Add(p); return pts.Count - 1; }
        public Point3d VertexAt(int i) => pts[i];
        public bool HasArrowHead { get; set; } = true;
        public ObjectId Annotation { get; set; }
        public ObjectId DimensionStyle { get => dimStyleId; set => dimStyleId = value; }
        public double Dimasz { get; set; } = 2.5;
        public double Dimgap { get; set; } = 0.625;
        public double Dimscale { get; set; } = 1;
        public ObjectId Dimldrblk { get; set; }
        public Color Dimclrd { get; set; }
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        internal override List<Piece> Pieces()
        {
            var r = new List<Piece>(); for (int i = 0; i + 1 < pts.Count; i++) r.Add(new LinePiece(pts[i], pts[i + 1], i, i + 1));
            if (r.Count == 0) throw new Runtime.Exception(ErrorStatus.DegenerateGeometry);
            return r;
        }
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < pts.Count; i++) pts[i] = pts[i].TransformBy(m); }
        internal override string Describe() => Head() + " vertices=" + string.Join(" ", pts);
    }

    public enum ContentType { MTextContent = 2 }

    public partial class MLeader : Entity
    {
        internal List<List<Point3d>> lines = new List<List<Point3d>>();
        public ContentType ContentType { get; set; } = ContentType.MTextContent;
        public MText MText { get; set; }
        public double ArrowSize { get; set; } = 2.5;
        public int AddLeader() { lines.Add(new List<Point3d>()); return lines.Count - 1; }
        internal override IEnumerable<Point3d> ExtentPoints() => lines.SelectMany(l => l).Concat(MText != null ? MText.ExtentPoints() : Enumerable.Empty<Point3d>());
        public override void TransformBy(Matrix3d m) { foreach (var l in lines) for (int i = 0; i < l.Count; i++) l[i] = l[i].TransformBy(m); MText?.TransformBy(m); }
        internal override string Describe() => Head() + " vertices=" + string.Join(" ", lines.SelectMany(l => l)) + " text=\"" + (MText?.Text ?? "") + "\"";
    }

    // ---------- regions ----------

    public enum BooleanOperationType { BoolUnite = 0, BoolIntersect = 1, BoolSubtract = 2 }

    /// <summary>A planar region held as outer and inner boundary polylines.</summary>
    public partial class Region : Entity
    {
        internal List<Polyline> outer = new List<Polyline>();
        internal List<Polyline> holes = new List<Polyline>();
        public Region() { }
        public static DBObjectCollection CreateFromCurves(DBObjectCollection curves)
        {
            var r = new DBObjectCollection();
            var closed = new List<Polyline>();
            var open = new List<Curve>();
            foreach (DBObject o in curves)
            {
                if (o is Circle c) { var p = new Polyline { Closed = true }; p.AddVertexAt(0, new Point2d(c.Center.X - c.Radius, c.Center.Y), 1, 0, 0); p.AddVertexAt(1, new Point2d(c.Center.X + c.Radius, c.Center.Y), 1, 0, 0); closed.Add(p); }
                else if (o is Polyline pl && (pl.Closed || pl.StartPoint.IsEqualTo(pl.EndPoint))) { var p = (Polyline)pl.Clone(); p.Closed = true; closed.Add(p); }
                else if (o is Curve cu) open.Add(cu);
            }
            if (open.Count > 0)
            {
                // chain open lines and arcs end to end into loops
                var loop = ChainLoop(open);
                if (loop != null) closed.Add(loop);
            }
            foreach (var p in closed) { var reg = new Region(); reg.outer.Add(p); r.Add(reg); }
            if (r.Count == 0) throw new Runtime.Exception(ErrorStatus.InvalidInput, "no closed loop");
            return r;
        }
        private static Polyline ChainLoop(List<Curve> curves)
        {
            var left = curves.ToList(); var pl = new Polyline { Closed = true }; var first = left[0]; left.RemoveAt(0);
            var pieces = new List<Piece>(first.Pieces()); var end = first.EndPoint; var start = first.StartPoint;
            while (left.Count > 0)
            {
                var next = left.FirstOrDefault(c => c.StartPoint.DistanceTo(end) < 1e-6 || c.EndPoint.DistanceTo(end) < 1e-6);
                if (next == null) return null;
                left.Remove(next);
                var c2 = (Curve)next.Clone(); if (c2.EndPoint.DistanceTo(end) < 1e-6 && c2.StartPoint.DistanceTo(end) >= 1e-6) c2.ReverseCurve();
                pieces.AddRange(c2.Pieces()); end = c2.EndPoint;
            }
            if (end.DistanceTo(start) > 1e-6) return null;
            int i = 0;
            foreach (var p in pieces) { var a = p.At(p.P0); pl.AddVertexAt(i++, new Point2d(a.X, a.Y), p is ArcPiece ap ? Math.Tan(ap.Sweep * Math.Sign(ap.N.Z == 0 ? 1 : ap.N.Z) / 4) : 0, 0, 0); }
            return pl;
        }
        public double Area => outer.Sum(p => p.Area) - holes.Sum(p => p.Area);
        public double Perimeter => outer.Concat(holes).Sum(p => p.Length);
        public Vector3d Normal { get; set; } = Vector3d.ZAxis;
        public bool IsNull => outer.Count == 0;
        /// <summary>Union adds the other's loops, subtract makes them holes, intersect keeps the smaller loops where one holds the other.</summary>
        public void BooleanOperation(BooleanOperationType op, Region other)
        {
            switch (op)
            {
                case BooleanOperationType.BoolUnite: outer.AddRange(other.outer); holes.AddRange(other.holes); break;
                case BooleanOperationType.BoolSubtract: holes.AddRange(other.outer); break;
                case BooleanOperationType.BoolIntersect:
                    if (Area > other.Area) { outer = other.outer.ToList(); holes = holes.Concat(other.holes).ToList(); }
                    break;
            }
            other.outer.Clear(); other.holes.Clear();
        }
        internal override List<Piece> Pieces() => outer.Concat(holes).SelectMany(p => p.Pieces()).ToList();
        internal override bool Extendable(int count, int index) => false;
        public override void TransformBy(Matrix3d m) { foreach (var p in outer.Concat(holes)) p.TransformBy(m); }
        public override object Clone() { var c = (Region)base.Clone(); c.outer = outer.Select(p => (Polyline)p.Clone()).ToList(); c.holes = holes.Select(p => (Polyline)p.Clone()).ToList(); return c; }
        public override void Explode(DBObjectCollection result) { foreach (var p in outer.Concat(holes)) p.Explode(result); }
        internal override string Describe() => Head() + " loops=" + (outer.Count + holes.Count) + " area=" + Fmt.N(Area);
    }

    public partial class Wipeout : Entity
    {
        private readonly List<Point2d> boundary = new List<Point2d>();
        public void SetFrom(Point2dCollection points, Vector3d normal) { boundary.Clear(); foreach (Point2d p in points) boundary.Add(p); }
        internal override IEnumerable<Point3d> ExtentPoints() => boundary.Select(p => new Point3d(p.X, p.Y, 0));
        public override void TransformBy(Matrix3d m) { for (int i = 0; i < boundary.Count; i++) { var q = new Point3d(boundary[i].X, boundary[i].Y, 0).TransformBy(m); boundary[i] = new Point2d(q.X, q.Y); } }
        internal override string Describe() => Head() + " boundary=" + string.Join(" ", boundary);
    }
}
