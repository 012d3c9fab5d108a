/*
 * Pl3d is a Cv3d subtype that adds nothing beyond a parameterless constructor.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Pl3d : Cv3d
    {
        public Pl3d() { }
    }
}
