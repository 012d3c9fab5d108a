/*
 * Turns an AutoCAD curve into point lists, one per exploded segment, and keeps them in
 * Coordinates. Pl3d adds nothing to Cv3d.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AutoToc;
using lorlaVik.AutoCad;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Pl3d : Cv3d
    {
        public Pl3d()
        {
        }
    }

    public class Polypoint
    {
        public List<List<Point3d>> Coordinates { get; set; }
        public Polypoint(Curve cv) 
        {
            List<List<Point3d>> lp = new List<List<Point3d>>();
            var cvs = cv.Explode<Curve>();
            foreach (var c in cvs)
            {
                if (c is Line ln) 
                    lp.Add(new List<Point3d>() { ln.StartPoint, ln.EndPoint });
                else if (c is Arc ar)
                    lp.Add(new List<Point3d>() { ar.StartPoint, ar.MidPoint(0.5), ar.EndPoint });
                else
                    lp.Add(new List<Point3d>() { c.StartPoint, c.EndPoint });
            }
            Coordinates = lp;
        }
    }
}
