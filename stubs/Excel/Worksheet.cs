// Plain stand-in for Excel's Worksheet (Excel can't be had here), over a ClosedXML worksheet.
using ClosedXML.Excel;

namespace Microsoft.Office.Interop.Excel
{
    public partial class Worksheet
    {
        internal readonly IXLWorksheet Sheet;
        private readonly Workbook wb;

        internal Worksheet(Workbook wb, IXLWorksheet sheet)
        {
            this.wb = wb;
            Sheet = sheet;
        }

        public string Name { get => Sheet.Name; set => Sheet.Name = value; }

        /// <summary>All cells of the sheet; Cells[row, column] gives one of them.</summary>
        public Range Cells => new Range(Sheet, 1, 1, XLHelper.MaxRowNumber, XLHelper.MaxColumnNumber);

        public Range Rows => Cells.Rows;
        public Range Columns => Cells.Columns;

        /// <summary>The block from the first to the last used cell (A1 on an empty sheet).</summary>
        public Range UsedRange
        {
            get
            {
                var used = Sheet.RangeUsed();
                if (used == null) return new Range(Sheet, 1, 1, 1, 1);
                var a = used.RangeAddress;
                return new Range(Sheet, a.FirstAddress.RowNumber, a.FirstAddress.ColumnNumber, a.LastAddress.RowNumber, a.LastAddress.ColumnNumber);
            }
        }

        /// <summary>Range[cell1, cell2] or Range["A1:D9"].</summary>
        public Range Range => Cells;

        public void Activate()
        {
            wb.ActiveSheet = this;
            wb.Application.ActiveWorkbook = wb;
        }
    }
}
