/*
 * Polypoint explodes a curve and stores one point list per piece: lines give their two endpoints,
 * arcs add a middle point from MidPoint(0.5) between start and end, and any other piece is reduced
 * to its start and end points.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Polypoint
    {
        public List<List<Point3d>> Coordinates { get; set; }
        public Polypoint( Curve cv)
        {
            var lists = new List<List<Point3d>>();
            foreach(var c in cv.Explode<Curve>())
            {
                if (c is Line)
                {
                    var l = (c as Line);
                    lists.Add(new List<Point3d>() { l.StartPoint, l.EndPoint });
                }
                else if (c is Arc)
                {
                    var l = c as Arc;
                    lists.Add(new List<Point3d> { l.StartPoint, l.MidPoint(0.5), l.EndPoint });
                } else lists.Add(new List<Point3d> {c.StartPoint,c.EndPoint});
                
            }
            Coordinates = lists;
        }
    }
}
