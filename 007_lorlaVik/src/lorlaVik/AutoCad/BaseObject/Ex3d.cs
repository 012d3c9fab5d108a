/*
 * A plain holder for a box's corner, edge-midpoint and centre points, its size and its edge
 * segments. CrossP tests those edges against another set of segments.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.Common;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Ex3d
    {
        public List<Ln3d> Ln3dList { get; set; }

        public List<Point3d> Point3dCollection { get; set; }

        public Point3d Center { get; set; }

        public Point3d MinPoint { get; set; }
        public Point3d MaxPoint { get; set; }

        public Point3d TopLeft { get; set; }
        public Point3d TopRight { get; set; }
        public Point3d TopCenter { get; set; }

        public Point3d MiddleLeft { get; set; }
        public Point3d MiddleRight { get; set; }
        public Point3d MiddleCenter { get; set; }

        public Point3d BottomLeft { get; set; }
        public Point3d BottomRight { get; set; }
        public Point3d BottomCenter { get; set; }

        public double Height { get; set; }
        public double Width { get; set; }

        public Extents3d Extents3d { get; set; }

        /// <summary>
        /// Returns true at the first pair of segments that intersect under the given mode and false
        /// when either list is empty. Ln3dList must not be null.
        /// </summary>
        public bool CrossP(List<Ln3d> thatlns, Intersect it = Intersect.OnBothOperands)
        {
            foreach (Ln3d thatl3d in thatlns)
                foreach (Ln3d thisl3d in Ln3dList)
                    if (thisl3d.CrossP(thatl3d, it))
                        return true;

            return false;
        }
    }
}
