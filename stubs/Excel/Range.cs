// Plain stand-in for Excel's Range, Font, Borders and Border (Excel can't be had here): a block of cells of a
// ClosedXML worksheet; Rows and Columns give the same block taken row by row or column by column.
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public partial class Range : IEnumerable
    {
        internal readonly IXLWorksheet Sheet;
        internal readonly int Row1, Col1, Row2, Col2;
        private readonly char by;   // 'c' cells, 'r' rows, 'k' columns

        internal Range(IXLWorksheet sheet, int row1, int col1, int row2, int col2, char by = 'c')
        {
            Sheet = sheet;
            Row1 = Math.Min(row1, row2); Row2 = Math.Max(row1, row2);
            Col1 = Math.Min(col1, col2); Col2 = Math.Max(col1, col2);
            this.by = by;
        }

        internal IXLRange Block => Sheet.Range(Row1, Col1, Row2, Col2);

        /// <summary>The style of the block; a single cell's own style (a one-cell ClosedXML range keeps a style of its own).</summary>
        private IXLStyle Styled => Row1 == Row2 && Col1 == Col2 ? Sheet.Cell(Row1, Col1).Style : Block.Style;

        /// <summary>
        /// [row, column] counts from this range's first cell; [cell1, cell2] spans two ranges; ["A1:D9"] is an address;
        /// Rows[i] and Columns[i] give the i-th row or column of the block. As Excel's, the item is an object, and
        /// setting it sets its value.
        /// </summary>
        public dynamic this[object a, object b = null]
        {
            get => At(a, b);
            set => At(a, b).Value = value;
        }

        private Range At(object a, object b)
        {
            if (a is Range r1)
            {
                var r2 = b as Range ?? r1;
                return new Range(Sheet, Math.Min(r1.Row1, r2.Row1), Math.Min(r1.Col1, r2.Col1), Math.Max(r1.Row2, r2.Row2), Math.Max(r1.Col2, r2.Col2));
            }
            if (a is string first && b is Range last) return At(At(first, null), last);
            if (a is string address)
            {
                var x = Sheet.Range(b is string to ? address + ":" + to : address).RangeAddress;
                return new Range(Sheet, x.FirstAddress.RowNumber, x.FirstAddress.ColumnNumber, x.LastAddress.RowNumber, x.LastAddress.ColumnNumber);
            }
            if (b == null && by == 'k') { int c = Col1 + Convert.ToInt32(a) - 1; return new Range(Sheet, Row1, c, Row2, c); }
            if (b == null && by == 'r') { int r = Row1 + Convert.ToInt32(a) - 1; return new Range(Sheet, r, Col1, r, Col2); }
            int row = Row1 + Convert.ToInt32(a) - 1, col = Col1 + Convert.ToInt32(b ?? 1) - 1;
            return new Range(Sheet, row, col, row, col);
        }

        public Range Cells => new Range(Sheet, Row1, Col1, Row2, Col2);

        /// <summary>xlCellTypeLastCell: the last used row and column of the sheet, as one cell.</summary>
        public Range SpecialCells(XlCellType Type, object Value = null)
        {
            var last = Sheet.LastCellUsed();
            return last == null ? new Range(Sheet, 1, 1, 1, 1)
                : new Range(Sheet, Sheet.LastRowUsed().RowNumber(), Sheet.LastColumnUsed().ColumnNumber(), Sheet.LastRowUsed().RowNumber(), Sheet.LastColumnUsed().ColumnNumber());
        }
        public Worksheet Parent => new Worksheet(Workbook.Of.TryGetValue(Sheet.Workbook, out var wb) ? wb : null, Sheet);

        /// <summary>The A1 address, "$B$5" or "$A$1:$D$9" (absolute unless asked otherwise).</summary>
        public string Address(object RowAbsolute = null, object ColumnAbsolute = null, XlReferenceStyle ReferenceStyle = XlReferenceStyle.xlA1,
            object External = null, object RelativeTo = null)
        {
            string r = Convert.ToBoolean(RowAbsolute ?? true) ? "$" : "", c = Convert.ToBoolean(ColumnAbsolute ?? true) ? "$" : "";
            string first = c + XLHelper.GetColumnLetterFromNumber(Col1) + r + Row1;
            return Row1 == Row2 && Col1 == Col2 ? first : first + ":" + c + XLHelper.GetColumnLetterFromNumber(Col2) + r + Row2;
        }
        /// <summary>The address in the user's language; A1 references read the same in every language.</summary>
        public string AddressLocal(object RowAbsolute = null, object ColumnAbsolute = null, XlReferenceStyle ReferenceStyle = XlReferenceStyle.xlA1,
            object External = null, object RelativeTo = null) => Address(RowAbsolute, ColumnAbsolute, ReferenceStyle, External, RelativeTo);
        public Range Rows => new Range(Sheet, Row1, Col1, Row2, Col2, 'r');
        public Range Columns => new Range(Sheet, Row1, Col1, Row2, Col2, 'k');
        public int Row => Row1;
        public int Column => Col1;
        public int Count => by == 'r' ? Row2 - Row1 + 1 : by == 'k' ? Col2 - Col1 + 1 : (Row2 - Row1 + 1) * (Col2 - Col1 + 1);

        public IEnumerator GetEnumerator()
        {
            for (int r = Row1; r <= Row2; r++)
            {
                if (by == 'k') break;
                if (by == 'r') { yield return new Range(Sheet, r, Col1, r, Col2); continue; }
                for (int c = Col1; c <= Col2; c++) yield return new Range(Sheet, r, c, r, c);
            }
            if (by == 'k')
                for (int c = Col1; c <= Col2; c++) yield return new Range(Sheet, Row1, c, Row2, c);
        }

        /// <summary>One cell gives its value; a block gives an array from [1, 1]. Setting a block fills every cell.</summary>
        public object Value
        {
            get
            {
                if (Row1 == Row2 && Col1 == Col2) return Read(Sheet.Cell(Row1, Col1));
                var values = Array.CreateInstance(typeof(object), new[] { Row2 - Row1 + 1, Col2 - Col1 + 1 }, new[] { 1, 1 });
                for (int r = Row1; r <= Row2; r++)
                    for (int c = Col1; c <= Col2; c++) values.SetValue(Read(Sheet.Cell(r, c)), r - Row1 + 1, c - Col1 + 1);
                return values;
            }
            set
            {
                var values = value as Array;
                for (int r = Row1; r <= Row2; r++)
                    for (int c = Col1; c <= Col2; c++)
                        Sheet.Cell(r, c).Value = XLCellValue.FromObject(values == null ? value
                            : values.GetValue(r - Row1 + values.GetLowerBound(0), c - Col1 + values.GetLowerBound(1)));
            }
        }

        public object Value2 { get => Value; set => Value = value; }

        /// <summary>The A1 formula of the first cell; setting it writes it to every cell.</summary>
        public object Formula
        {
            get => Sheet.Cell(Row1, Col1).FormulaA1;
            set { for (int r = Row1; r <= Row2; r++) for (int c = Col1; c <= Col2; c++) Sheet.Cell(r, c).FormulaA1 = Convert.ToString(value); }
        }

        /// <summary>An array formula over the range.</summary>
        public object FormulaArray
        {
            get => Sheet.Cell(Row1, Col1).FormulaA1;
            set => Block.FormulaArrayA1 = Convert.ToString(value);
        }

        private static object Read(IXLCell cell)
        {
            var v = cell.Value;
            switch (v.Type)
            {
                case XLDataType.Blank: return null;
                case XLDataType.Boolean: return v.GetBoolean();
                case XLDataType.Number: return v.GetNumber();
                case XLDataType.DateTime: return v.GetDateTime();
                default: return v.ToString();
            }
        }

        public void Merge() => Block.Merge();

        public double RowHeight
        {
            get => Sheet.Row(Row1).Height;
            set { for (int r = Row1; r <= Row2; r++) Sheet.Row(r).Height = value; }
        }

        public double ColumnWidth
        {
            get => Sheet.Column(Col1).Width;
            set { for (int c = Col1; c <= Col2; c++) Sheet.Column(c).Width = value; }
        }

        /// <summary>Fits the heights of Rows, or the widths of Columns, to their text.</summary>
        public void AutoFit()
        {
            if (by == 'r') Sheet.Rows(Row1, Row2).AdjustToContents();
            else Sheet.Columns(Col1, Col2).AdjustToContents(Row1, Row2);
        }

        public Font Font => new Font(Styled.Font);

        /// <summary>Excel's named style of the range; here its font is the range's own.</summary>
        public Range Style => this;

        public object HorizontalAlignment
        {
            get => Styled.Alignment.Horizontal;
            set => Styled.Alignment.Horizontal =
                (XlHAlign)Convert.ToInt32(value) == XlHAlign.xlHAlignCenter ? XLAlignmentHorizontalValues.Center
                : (XlHAlign)Convert.ToInt32(value) == XlHAlign.xlHAlignLeft ? XLAlignmentHorizontalValues.Left
                : (XlHAlign)Convert.ToInt32(value) == XlHAlign.xlHAlignRight ? XLAlignmentHorizontalValues.Right
                : XLAlignmentHorizontalValues.General;
        }

        public object VerticalAlignment
        {
            get => Styled.Alignment.Vertical;
            set => Styled.Alignment.Vertical =
                (XlVAlign)Convert.ToInt32(value) == XlVAlign.xlVAlignCenter ? XLAlignmentVerticalValues.Center
                : (XlVAlign)Convert.ToInt32(value) == XlVAlign.xlVAlignTop ? XLAlignmentVerticalValues.Top
                : XLAlignmentVerticalValues.Bottom;
        }

        public object WrapText
        {
            get => Styled.Alignment.WrapText;
            set => Styled.Alignment.WrapText = Convert.ToBoolean(value);
        }

        public Borders Borders => new Borders(this);
    }

    public partial class Font
    {
        private readonly IXLFont font;
        internal Font(IXLFont font) => this.font = font;

        public object Bold { get => font.Bold; set => font.Bold = Convert.ToBoolean(value); }
        public object Size { get => font.FontSize; set => font.FontSize = Convert.ToDouble(value); }
        public object Italic { get => font.Italic; set => font.Italic = Convert.ToBoolean(value); }
    }

    public partial class Borders
    {
        private readonly Range range;
        internal Borders(Range range) => this.range = range;

        /// <summary>Borders.Item[index] as well as Borders[index].</summary>
        public Borders Item => this;

        [IndexerName("_Default")]
        public Border this[XlBordersIndex index] => new Border(range, index);
    }

    public partial class Border
    {
        private readonly Range range;
        private readonly XlBordersIndex index;
        private object lineStyle;

        internal Border(Range range, XlBordersIndex index)
        {
            this.range = range;
            this.index = index;
        }

        /// <summary>Draws (or, with xlLineStyleNone, clears) the edge or the inner lines of the range.</summary>
        public object LineStyle
        {
            get => lineStyle;
            set
            {
                lineStyle = value;
                Apply((XlLineStyle)Convert.ToInt32(value) == XlLineStyle.xlLineStyleNone ? XLBorderStyleValues.None : XLBorderStyleValues.Thin);
            }
        }

        /// <summary>Sets the style of the edge or the inner lines of the range.</summary>
        internal void Apply(XLBorderStyleValues style)
        {
            var s = range.Sheet;
            int r1 = range.Row1, c1 = range.Col1, r2 = range.Row2, c2 = range.Col2;
            switch (index)
            {
                case XlBordersIndex.xlEdgeTop: s.Range(r1, c1, r1, c2).Style.Border.TopBorder = style; break;
                case XlBordersIndex.xlEdgeBottom: s.Range(r2, c1, r2, c2).Style.Border.BottomBorder = style; break;
                case XlBordersIndex.xlEdgeLeft: s.Range(r1, c1, r2, c1).Style.Border.LeftBorder = style; break;
                case XlBordersIndex.xlEdgeRight: s.Range(r1, c2, r2, c2).Style.Border.RightBorder = style; break;
                case XlBordersIndex.xlInsideHorizontal: if (r2 > r1) s.Range(r1, c1, r2 - 1, c2).Style.Border.BottomBorder = style; break;
                case XlBordersIndex.xlInsideVertical: if (c2 > c1) s.Range(r1, c1, r2, c2 - 1).Style.Border.RightBorder = style; break;
            }
        }
    }
}
