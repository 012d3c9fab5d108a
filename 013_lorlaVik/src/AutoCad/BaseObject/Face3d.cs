/*
 * Wraps one face of a 3D solid. The constructor sets only the vertices and their average point;
 * callers fill in the solid, face, subentity id, planarity and normal. ExtrudeFaces needs Solid3d
 * and SubentityPathId set before it is called.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Face3d
    {
        public Face Face { get; set; }
                
        public Solid3d Solid3d { get; set; }
        public Point3d AveragePoint { get; set; }
        public List<Point3d> Vertices { get; set; }
        public SubentityId SubentityPathId { get; set; }

        public bool IsPlanar { get; set; }
        public Vector3d Normal { get; set; }
        public Face3d(List<Point3d> _Vertices)
        {
            Vertices = _Vertices;
            AveragePoint=_Vertices.AveragePoint();
        }

        public void ExtrudeFaces(double height,double taper)
        {
            Solid3d.ExtrudeFaces(SubentityPathId.ConvertToArray(),height, taper);
        }
    }
}
