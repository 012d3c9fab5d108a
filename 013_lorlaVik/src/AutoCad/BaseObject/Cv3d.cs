/*
 * Curve fields shared by the arc and circle records, which their subclasses fill in.
 */
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Cv3d
    {
        public List<Point3d> Coordinates { get; set; }
        public Point3d StartPoint { get; set; }
        public Point3d EndPoint { get; set; }
        public double Length { get; set; }

        public Point3d MidPoint { get; set; }
    }
}
