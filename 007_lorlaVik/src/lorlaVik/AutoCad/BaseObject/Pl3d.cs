/*
 * A Cv3d subtype with only a parameterless constructor.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using lorlaVik.AutoCad.Utils;
using lorlaVik.Common;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Pl3d : Cv3d
    {
        public Pl3d() { }
    }
}
