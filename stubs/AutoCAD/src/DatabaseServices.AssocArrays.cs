// A plain stand-in for AutoCAD's .NET API, written for this project: associative arrays, and the members of objects,
// curves, table cells, views, blocks, attributes and xrefs that the lorlaVik library and its AutoToc/EVVEFEN plug-in call.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBObject
    {
        /// <summary>The extents of an entity; null for other objects.</summary>
        public Extents3d? Bounds => (this as Entity)?.Bounds;
        /// <summary>The groups that hold this object (a group reacts to its members).</summary>
        public ObjectIdCollection GetPersistentReactorIds()
        {
            var c = new ObjectIdCollection();
            if (db == null || !(this is Entity e)) return c;
            foreach (var entry in (DBDictionary)db.GroupDictionaryId.obj)
                if (entry.Value.obj is Group g && g.Has(e)) c.Add(entry.Value);
            return c;
        }
    }

    public partial class Curve
    {
        /// <summary>Joins e onto the curve where the curve can take it (polylines).</summary>
        public void JoinEntity(Entity e)
        {
            if (this is Polyline p) p.JoinEntity(e);
            else throw new Runtime.Exception(Runtime.ErrorStatus.NotApplicable, "cannot join to " + GetType().Name);
        }
        public void JoinEntities(Entity[] es) { foreach (var e in es) JoinEntity(e); }
    }

    public partial class CellBorder
    {
        public double? Margin { get; set; }
    }
    public partial class CellBorders
    {
        public CellBorder Top { get; } = new CellBorder();
        public CellBorder Bottom { get; } = new CellBorder();
        public CellBorder Left { get; } = new CellBorder();
        public CellBorder Right { get; } = new CellBorder();
        public CellBorder Horizontal { get; } = new CellBorder();
        public CellBorder Vertical { get; } = new CellBorder();
    }
    public partial class Cell
    {
        public CellBorders Borders { get; } = new CellBorders();
    }
    public partial class Row
    {
        public string Style { get; set; } = "Data";
    }

    public partial class ViewTableRecord
    {
        /// <summary>The layout the view was saved in (null for model space views).</summary>
        public ObjectId Layout { get; set; }
    }

    public partial class Database
    {
        public Handle Handseed => new Handle(nextHandle);
        /// <summary>The block of an xref's database; the stand-in loads no xrefs, so none.</summary>
        public ObjectId XrefBlockId { get; internal set; }
        public void RestoreForwardingXrefSymbols() { }
        public void RestoreOriginalXrefSymbols() { }
    }
    public partial class BlockTableRecord
    {
        /// <summary>The attached drawing of an xref block; the stand-in reads no DWG, so there is none.</summary>
        public Database GetXrefDatabase(bool includeUnresolved) => null;
    }
    public sealed partial class XrefFileLock : IDisposable
    {
        public static XrefFileLock LockFile(ObjectId xrefBlockId) => new XrefFileLock();
        public void Dispose() { }
    }
    public partial class AttributeReference
    {
        /// <summary>The attribute's text as MText (at its position, height and layer).</summary>
        public MText MTextAttribute => new MText { Contents = TextString, Location = Position, TextHeight = Height, Layer = Layer };
    }

    /// <summary>A point that an associative array hangs on.</summary>
    public partial class VertexRef
    {
        public VertexRef(Point3d p) { Point = p; }
        public Point3d Point { get; }
    }
    public partial class AssocArrayRectangularParameters
    {
        public AssocArrayRectangularParameters(double columnSpacing, double rowSpacing, double levelSpacing, int columnCount, int rowCount, int levelCount, double rowElevation, double axesAngle)
        {
            ColumnSpacing = columnSpacing; RowSpacing = rowSpacing; ColumnCount = columnCount; RowCount = rowCount;
        }
        public double ColumnSpacing { get; }
        public double RowSpacing { get; }
        public int ColumnCount { get; }
        public int RowCount { get; }
        public VertexRef BasePoint { get; set; }
        public Vector3d XAxisDirection { get; set; } = Vector3d.XAxis;
        public Vector3d YAxisDirection { get; set; } = Vector3d.YAxis;
    }
    /// <summary>
    /// A rectangular array: the source entities copied into every row and column of the grid
    /// (the first cell too), appended to the current space.
    /// </summary>
    public partial class AssocArray
    {
        public List<ObjectId> Items { get; } = new List<ObjectId>();
        public static AssocArray CreateArray(ObjectIdCollection sourceEntities, VertexRef basePoint, AssocArrayRectangularParameters p)
        {
            var a = new AssocArray();
            var db = HostApplicationServices.WorkingDatabase;
            var space = (BlockTableRecord)db.CurrentSpaceId.obj;
            for (int r = 0; r < p.RowCount; r++)
                for (int c = 0; c < p.ColumnCount; c++)
                {
                    var move = Matrix3d.Displacement(p.XAxisDirection * (c * p.ColumnSpacing) + p.YAxisDirection * (r * p.RowSpacing));
                    foreach (ObjectId id in sourceEntities)
                        if (id.obj is Entity e)
                        {
                            var copy = (Entity)e.Clone();
                            copy.TransformBy(move);
                            a.Items.Add(space.AppendEntity(copy));
                        }
                }
            return a;
        }
    }
    public static partial class AssocManager
    {
        /// <summary>The stand-in's arrays are made at once; nothing is left to evaluate.</summary>
        public static int EvaluateTopLevelNetwork(Database db, object evaluationCallback, int callbackOrder) => 0;
    }
}

namespace Autodesk.AutoCAD.EditorInput
{
    public partial class CommandResult : System.Runtime.CompilerServices.INotifyCompletion { }
}

namespace Autodesk.AutoCAD.Geometry
{
    public partial class Plane : IDisposable
    {
        public void Dispose() { }
    }
}

namespace Autodesk.AutoCAD.Windows.Data
{
    public static partial class CMLContentSearchPreviews
    {
        /// <summary>A block's preview image; the stand-in renders none, so there is no image.</summary>
        public static System.Windows.Media.ImageSource GetBlockTRThumbnail(DatabaseServices.BlockTableRecord btr) => null;
    }
}
