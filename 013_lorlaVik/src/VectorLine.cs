/*
 * Holds a segment as two public Vector fields, Start and End, built from x and y pairs.
 */
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik
{
    public class VectorLine
    {
        public Vector Start;
        public Vector End;

        public VectorLine(double x1, double y1, double x2, double y2)
        {
            Start = new Vector(x1, y1);
            End = new Vector(x2, y2);
        }
    }
}
