// Plain stand-in for Excel's interop (see Excel.csproj): cell fill, text, selection, the active window and save-as that
// the wall quantity workbooks (vallavan's Shop_Tuong) use.
using System;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public partial class Range
    {
        public Interior Interior => new Interior(this);

        /// <summary>The first cell's value as shown.</summary>
        public object Text => Sheet.Cell(Row1, Col1).GetFormattedString();

        /// <summary>Selects the block in its sheet (the selection is saved with the workbook).</summary>
        public void Select() { Sheet.SelectedRanges.RemoveAll(); Sheet.SelectedRanges.Add(Block); }

        public object NumberFormat
        {
            get => Styled.NumberFormat.Format;
            set => Block.Style.NumberFormat.Format = Convert.ToString(value);
        }
    }

    /// <summary>The fill of a range; ColorIndex is a colour of Excel's indexed palette.</summary>
    public partial class Interior
    {
        private readonly Range range;
        internal Interior(Range range) => this.range = range;
        private object colorIndex;

        public object ColorIndex
        {
            get => colorIndex;
            set { colorIndex = value; range.Block.Style.Fill.BackgroundColor = XLColor.FromIndex(Convert.ToInt32(value)); }
        }

        private IXLFill Fill => range.Block.FirstCell().Style.Fill;

        /// <summary>The fill colour as Excel's RGB number (red in the low byte).</summary>
        public object Color
        {
            get { var c = Fill.BackgroundColor; if (c.ColorType != XLColorType.Color) return 0xFFFFFF; var k = c.Color; return k.R | k.G << 8 | k.B << 16; }
            set { var n = Convert.ToInt32(value); range.Block.Style.Fill.BackgroundColor = XLColor.FromArgb(n & 0xFF, n >> 8 & 0xFF, n >> 16 & 0xFF); }
        }

        /// <summary>xlSolid (1) for a filled cell, xlNone (-4142) for none; setting xlNone clears the fill.</summary>
        public object Pattern
        {
            get => Fill.PatternType == XLFillPatternValues.None ? -4142 : 1;
            set { if (Convert.ToInt32(value) == -4142) range.Block.Style.Fill.PatternType = XLFillPatternValues.None; }
        }
    }

    /// <summary>The window of the active workbook: only its first shown row.</summary>
    public partial class Window
    {
        public int ScrollRow { get; set; } = 1;
    }

    public partial class Application
    {
        public Window ActiveWindow { get; } = new Window();
    }

    public partial class Workbook
    {
        /// <summary>SaveAs with a file format: the file is always written as .xlsx (format 51, the one the callers ask for).</summary>
        public void SaveAs(object Filename, object FileFormat) => SaveAs(Filename);

        public void Activate() => Application.ActiveWorkbook = this;
    }

    public partial class Borders
    {
        /// <summary>Borders.LineStyle: every edge and inner line of the range at once.</summary>
        public object LineStyle
        {
            get => this[XlBordersIndex.xlEdgeTop].LineStyle;
            set
            {
                foreach (XlBordersIndex i in new[] { XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeLeft,
                                                     XlBordersIndex.xlEdgeRight, XlBordersIndex.xlInsideHorizontal, XlBordersIndex.xlInsideVertical })
                    this[i].LineStyle = value;
            }
        }
    }
}
