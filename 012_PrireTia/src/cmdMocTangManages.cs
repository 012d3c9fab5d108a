/*
 * Returns the id of the story block definition named by Defs.StoryBlock, building it only when the
 * drawing lacks one.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;
using lorlaVik;
using lorlaVik.AutoCad;
using lorlaVik.AutoCad.ObjectExtents;
using System.Windows.Forms;

namespace PrireTia
{
    static class cmdMocTangManages
    {

        /// <summary>
        /// The block is a circle of radius 20*scale crossed by a vertical and a horizontal line,
        /// each 60*scale long, all on layer "0" with color index 0.
        /// </summary>
        public static ObjectId CreateNewStoryBlockTableRecord(this Database db, double scale = 1.0)
        {
            var tbl = db.Search(Defs.StoryBlock, lorlaVik.AutoCad.TBType.Block);
            // When the block already exists it is returned unchanged, so scale has no effect.
            if (!tbl.IsNull) return tbl;
            using (var tr = db.Start())
            {
                BlockTable bt = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForWrite);
                BlockTableRecord td = new BlockTableRecord();
                td.Name = Defs.StoryBlock;
                tbl = bt.Add(td);
                tr.AddNewlyCreatedDBObject(td, true);

                Circle circle;
                circle = new Circle(Point3d.Origin, Vector3d.ZAxis, 20*scale);
                circle.SetLayer("0"); circle.ColorIndex = 0;
                td.AppendEntity(circle);
                tr.AddNewlyCreatedDBObject(circle, true);

                Line line;
                line = new Line(new Point3d(0, -30 * scale, 0), new Point3d(0, 30 * scale, 0));
                line.SetLayer("0"); line.ColorIndex = 0;
                td.AppendEntity(line);
                tr.AddNewlyCreatedDBObject(line, true);

                // The clone keeps the first line's layer and color, and only its endpoints are
                // moved to make the horizontal line.
                line = line.Clone() as Line;
                line.StartPoint = new Point3d(-30 * scale, 0, 0);
                line.EndPoint = new Point3d(30 * scale, 0, 0);
                td.AppendEntity(line);
                tr.AddNewlyCreatedDBObject(line, true);
                tr.Commit();
            }
            return tbl;
        }
    }
}
