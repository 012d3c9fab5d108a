// A plain stand-in for AutoCAD's .NET API, written for this project: table cells' colours, borders and blocks, and a
// solid taking another's shape.
using System.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class CellBorder
    {
        public Colors.Color Color { get; set; }
    }

    public partial class Cell
    {
        public ObjectId BlockTableRecordId { get; set; }
    }

    /// <summary>A range also stands for one cell (a Cell is a CellRange in AutoCAD): its colour goes to that cell.</summary>
    public partial class CellRange
    {
        private Cell cell;
        private Colors.Color contentColor;
        public static explicit operator CellRange(Cell c) => new CellRange(0, 0, 0, 0) { cell = c };
        public Colors.Color ContentColor { get => cell != null ? cell.ContentColor : contentColor; set { contentColor = value; if (cell != null) cell.ContentColor = value; } }
    }

    /// <summary>Setting a property on the whole collection sets it on every cell.</summary>
    public partial class CellCollection
    {
        private System.Collections.Generic.IEnumerable<Cell> All => t.cells.SelectMany(r => r);
        public ObjectId TextStyleId { get => All.Select(c => c.TextStyleId).FirstOrDefault(); set { foreach (var c in All) c.TextStyleId = value; } }
        public Colors.Color ContentColor { get => All.Select(c => c.ContentColor).FirstOrDefault(); set { foreach (var c in All) c.ContentColor = value; } }
        public CellBorders Borders { get; } = new CellBorders();
    }

    public partial class Table
    {
        public void SetBlockTableRecordId(int row, int column, ObjectId blockId, bool autoFit) { cells[row][column].BlockTableRecordId = blockId; }
    }

    public partial class Solid3d
    {
        /// <summary>Takes the other solid's shape in place, keeping this object's identity.</summary>
        public void CopyFrom(Runtime.RXObject other)
        {
            if (other is Solid3d s) { min = s.min; max = s.max; volume = s.volume; empty = s.empty; }
        }
    }
}
