// Plain stand-in for Excel's interop (see Excel.csproj): the drawing shapes that vallavan's steel tables (Tao_Thep
// Exportings/DrawShapes: bar shapes beside a steel table) put on a sheet. Shapes are kept on the worksheet in memory with
// their position, size, line, fill and text; ClosedXML writes no drawing shapes, so they are not saved into the file.
using System;
using System.Collections.Generic;
using System.Linq;
using Microsoft.Office.Core;

namespace Microsoft.Office.Core
{
    public enum MsoTriState { msoTrue = -1, msoFalse = 0, msoCTrue = 1, msoTriStateToggle = -3, msoTriStateMixed = -2 }
    public enum MsoAutoShapeType { msoShapeRectangle = 1, msoShapeOval = 9 }
    public enum MsoLineStyle { msoLineSingle = 1, msoLineThinThin = 2 }
    public enum MsoParagraphAlignment { msoAlignLeft = 1, msoAlignCenter = 2, msoAlignRight = 3 }
    public enum MsoVerticalAnchor { msoAnchorTop = 1, msoAnchorMiddle = 3, msoAnchorBottom = 4 }
    public enum MsoTextUnderlineType { msoNoUnderline = 0, msoUnderlineSingleLine = 2 }
    public enum MsoTextOrientation { msoTextOrientationHorizontal = 1 }

    public class ColorFormat { public int RGB { get; set; } }
    public class FillFormat { public MsoTriState Visible { get; set; } = MsoTriState.msoTrue; public ColorFormat ForeColor { get; } = new ColorFormat(); }
    public class LineFormat
    {
        public float Weight { get; set; } = 0.75f;
        public MsoLineStyle Style { get; set; } = MsoLineStyle.msoLineSingle;
        public MsoTriState Visible { get; set; } = MsoTriState.msoTrue;
        public ColorFormat ForeColor { get; } = new ColorFormat();
    }
    public class Font2
    {
        public FillFormat Fill { get; } = new FillFormat();
        public string Name { get; set; } = "Calibri";
        public MsoTriState Bold { get; set; }
        public MsoTriState Italic { get; set; }
        public MsoTextUnderlineType UnderlineStyle { get; set; }
    }
    public class ParagraphFormat2 { public MsoParagraphAlignment Alignment { get; set; } = MsoParagraphAlignment.msoAlignLeft; }
    public class TextRange2
    {
        public string Text { get; set; } = "";
        public Font2 Font { get; } = new Font2();
        public ParagraphFormat2 ParagraphFormat { get; } = new ParagraphFormat2();
    }
    public class TextFrame2
    {
        public TextRange2 TextRange { get; } = new TextRange2();
        public MsoVerticalAnchor VerticalAnchor { get; set; } = MsoVerticalAnchor.msoAnchorTop;
        public float MarginLeft { get; set; } = 7.2f;
        public float MarginRight { get; set; } = 7.2f;
        public float MarginTop { get; set; } = 3.6f;
        public float MarginBottom { get; set; } = 3.6f;
        public MsoTriState WordWrap { get; set; } = MsoTriState.msoTrue;
    }
    public class TextEffectFormat { public float FontSize { get; set; } = 11; }
}

namespace Microsoft.Office.Interop.Excel
{
    public partial class Worksheet
    {
        private Shapes shapes;
        public Shapes Shapes => shapes ?? (shapes = new Shapes());
    }

    /// <summary>The drawing shapes of a sheet, in the order they were added; names are "Shape 1", "Shape 2"...</summary>
    public class Shapes : IEnumerable<Shape>
    {
        internal readonly List<Shape> List = new List<Shape>();
        private int next;

        public int Count => List.Count;
        public IEnumerator<Shape> GetEnumerator() => List.GetEnumerator();
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => List.GetEnumerator();

        internal Shape New(string kind, float left, float top, float width, float height)
        {
            var s = new Shape(this) { Kind = kind, Name = kind + " " + (++next), Left = left, Top = top, Width = width, Height = height };
            List.Add(s);
            return s;
        }

        public Shape AddLine(float beginX, float beginY, float endX, float endY)
        {
            var s = New("Line", Math.Min(beginX, endX), Math.Min(beginY, endY), Math.Abs(endX - beginX), Math.Abs(endY - beginY));
            s.Points = new[] { new[] { beginX, beginY }, new[] { endX, endY } };
            return s;
        }

        /// <summary>Points as a float[n, 2] array of x, y.</summary>
        public Shape AddPolyline(object safeArrayOfPoints)
        {
            var a = (Array)safeArrayOfPoints;
            var pts = Enumerable.Range(0, a.GetLength(0)).Select(i => new[] { Convert.ToSingle(a.GetValue(i, 0)), Convert.ToSingle(a.GetValue(i, 1)) }).ToArray();
            float x0 = pts.Min(p => p[0]), y0 = pts.Min(p => p[1]);
            var s = New("Freeform", x0, y0, pts.Max(p => p[0]) - x0, pts.Max(p => p[1]) - y0);
            s.Points = pts;
            return s;
        }

        public Shape AddShape(MsoAutoShapeType type, float left, float top, float width, float height)
        {
            var s = New(type == MsoAutoShapeType.msoShapeOval ? "Oval" : "Rectangle", left, top, width, height);
            s.AutoShapeType = type;
            return s;
        }

        public Shape AddTextbox(MsoTextOrientation orientation, float left, float top, float width, float height) => New("TextBox", left, top, width, height);

        public Shape Item(object index) => index is string n ? List.First(s => s.Name == n) : List[Convert.ToInt32(index) - 1];

        /// <summary>Range(names) picks shapes by name.</summary>
        public ShapeRange Range(object index)
        {
            var names = index is string n ? new[] { n } : ((System.Collections.IEnumerable)index).Cast<object>().Select(Convert.ToString).ToArray();
            return new ShapeRange(this, names.Select(x => List.First(s => s.Name == x)).ToList());
        }
    }

    public class ShapeRange
    {
        private readonly Shapes owner;
        internal readonly List<Shape> Items;
        internal ShapeRange(Shapes owner, List<Shape> items) { this.owner = owner; Items = items; }
        public int Count => Items.Count;

        /// <summary>One group shape over the bounds of the items, which move and scale with it.</summary>
        public Shape Group()
        {
            float l = Items.Min(s => s.Left), t = Items.Min(s => s.Top);
            var g = owner.New("Group", l, t, Items.Max(s => s.Left + s.Width) - l, Items.Max(s => s.Top + s.Height) - t);
            foreach (var s in Items) owner.List.Remove(s);
            g.GroupItems.AddRange(Items);
            return g;
        }
    }

    public class Shape
    {
        private readonly Shapes owner;
        internal Shape(Shapes owner) { this.owner = owner; }

        public string Name { get; set; }
        /// <summary>Line, Freeform, Oval, Rectangle, TextBox or Group.</summary>
        public string Kind { get; internal set; }
        public MsoAutoShapeType AutoShapeType { get; internal set; }
        public float Left { get; set; }
        public float Top { get; set; }
        public float Width { get; set; }
        public float Height { get; set; }
        public float Rotation { get; set; }
        public float[][] Points { get; internal set; }
        public List<Shape> GroupItems { get; } = new List<Shape>();
        public LineFormat Line { get; } = new LineFormat();
        public FillFormat Fill { get; } = new FillFormat();
        public TextFrame TextFrame => new TextFrame(this);
        public TextFrame2 TextFrame2 { get; } = new TextFrame2();
        public TextEffectFormat TextEffect { get; } = new TextEffectFormat();

        public void IncrementLeft(float increment) => Move(increment, 0);
        public void IncrementTop(float increment) => Move(0, increment);

        private void Move(float dx, float dy)
        {
            Left += dx; Top += dy;
            if (Points != null) foreach (var p in Points) { p[0] += dx; p[1] += dy; }
            foreach (var s in GroupItems) s.Move(dx, dy);
        }

        /// <summary>Scales the width by factor, keeping the left edge (the items of a group scale with it).</summary>
        public void ScaleWidth(float factor, MsoTriState relativeToOriginalSize) => ScaleX(factor, Left);

        private void ScaleX(float factor, float x0)
        {
            Left = x0 + (Left - x0) * factor; Width *= factor;
            if (Points != null) foreach (var p in Points) p[0] = x0 + (p[0] - x0) * factor;
            foreach (var s in GroupItems) s.ScaleX(factor, x0);
        }

        public void Delete()
        {
            if (!owner.List.Remove(this))
                foreach (var g in owner.List) if (g.RemoveItem(this)) break;
        }

        private bool RemoveItem(Shape s) => GroupItems.Remove(s) || GroupItems.Any(g => g.RemoveItem(s));
    }

    /// <summary>The text of a text box; Characters(start, length).Text reads and writes all of it, as it is called.</summary>
    public class TextFrame
    {
        private readonly Shape shape;
        internal TextFrame(Shape shape) { this.shape = shape; }
        public Characters Characters(object start = null, object length = null) => new Characters(shape);
    }

    public class Characters
    {
        private readonly Shape shape;
        internal Characters(Shape shape) { this.shape = shape; }
        public string Text { get => shape.TextFrame2.TextRange.Text; set => shape.TextFrame2.TextRange.Text = value; }
    }
}
