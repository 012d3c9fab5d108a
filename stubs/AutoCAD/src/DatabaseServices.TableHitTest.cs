// A plain stand-in for AutoCAD's .NET API, written for this project: Table.HitTest, the cell under a point.
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    /// <summary>Cell found by Table.HitTest; Row and Column are -1 when the point is outside the table.</summary>
    public struct TableHitTestInfo
    {
        public int Row { get; set; }
        public int Column { get; set; }
    }

    public partial class Table
    {
        /// <summary>The cell under a point (the table grows from Position along Direction and downwards).</summary>
        public TableHitTestInfo HitTest(Point3d pt, Vector3d viewVector)
        {
            var d = Direction.GetNormal(); var down = new Vector3d(d.Y, -d.X, 0);
            var v = pt - Position; double x = v.DotProduct(d), y = v.DotProduct(down);
            var r = new TableHitTestInfo { Row = -1, Column = -1 };
            double acc = 0;
            for (int i = 0; i < Columns.Count; i++) { if (x >= acc && x <= acc + Columns[i].Width) { r.Column = i; break; } acc += Columns[i].Width; }
            acc = 0;
            for (int i = 0; i < Rows.Count; i++) { if (y >= acc && y <= acc + Rows[i].Height) { r.Row = i; break; } acc += Rows[i].Height; }
            if (r.Row < 0 || r.Column < 0) { r.Row = -1; r.Column = -1; }
            return r;
        }
    }
}
