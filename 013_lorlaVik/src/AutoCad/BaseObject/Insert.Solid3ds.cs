/*
 * Declares an empty Solid3ds class with only a parameterless constructor.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace lorlaVik.AutoCad.BaseObject
{
    public class Solid3ds
    {
        public Solid3ds()
        {
        }
    }
}
