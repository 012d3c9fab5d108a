/*
 * Circle record made of a centre and a radius. This constructor leaves the inherited curve fields
 * unset.
 */
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Cc3d : Cv3d
    {
        public Cc3d(Point3d c, double r)
        {
            Center = c;
            Radius = r;
        }
        public Point3d Center { get; set; }
        public double Radius { get; set; }
    }
}
