/*
 * Holds point coordinates grouped as lists of point lists.
 */
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace lorlaVik.AutoCad.BaseObject;

public class Polypoint
{
    public List<List<Point3d>> Coordinates { get; set; }
}
