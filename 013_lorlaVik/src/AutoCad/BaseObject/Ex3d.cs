/*
 * Takes an Extents3d box and works out its lines, point list, corners, edge midpoints, centre and
 * size once, through extension methods, so callers read stored values. Every property has a plain
 * setter, so changing Extents3d later does not refresh the derived points or sizes. CrossP runs
 * intersection tests against the stored box edges.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Ex3d
    {
        public List<Ln3d> Ln3dList  { get; set; }
        public List<Point3d> Point3dCollection { get; set; }
        public Point3d Center  { get; set; }

        public Point3d MinPoint { get; set; }
        /// <summary>
        /// Top Right Corner
        /// </summary>
        public Point3d MaxPoint  { get; set; }
        public Point3d TopLeft  { get; set; }
        public Point3d TopRight  { get; set; }
        public Point3d TopCenter  { get; set; }
        public Point3d MiddleLeft  { get; set; }
        public Point3d MiddleRight  { get; set; }
        public Point3d MiddleCenter  { get; set; }
        public Point3d BottomLeft  { get; set; }
        public Point3d BottomRight  { get; set; }
        public Point3d BottomCenter  { get; set; }
        public double Height  { get; set; }
        public double Width  { get; set; }
        public Extents3d Extents3d { get; set; }

        public Ex3d(Extents3d e3d)
        {
            Extents3d= e3d;
            Ln3dList = e3d.ToLn3dList();
            // Center and MiddleCenter are both filled from MiddleCenter(), so they hold the same
            // point.
            Center = e3d.MiddleCenter();
            Point3dCollection = e3d.CoordinatesFull();
            MinPoint = e3d.MinPoint;
            MaxPoint = e3d.MaxPoint;
            TopLeft = e3d.TopLeft();
            TopRight = e3d.TopRight();
            TopCenter = e3d.TopCenter();
            MiddleLeft = e3d.MiddleLeft();
            MiddleRight = e3d.MiddleRight();
            MiddleCenter = e3d.MiddleCenter();
            BottomLeft = e3d.BottomLeft();
            BottomRight = e3d.BottomRight();
            BottomCenter = e3d.BottomCenter();
            Height= e3d.Height();
            Width = e3d.Width();
        }

        /// <summary>
        /// Passes the stored edge lines to the list extension. By default it counts only
        /// intersections that lie on both sets of segments.
        /// </summary>
        public bool CrossP(List<Ln3d> thatlns, Intersect it = Intersect.OnBothOperands) => Ln3dList.CrossP(thatlns, it);
    }
}
