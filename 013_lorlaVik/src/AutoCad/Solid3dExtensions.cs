using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Colors;
using Color = Autodesk.AutoCAD.Colors.Color;

namespace lorlaVik.AutoCad
{
    public static class Solid3dExtensions
    {
        /// <summary>
        /// Computing mass properties needs a solid with a valid body.
        /// </summary>
        public static Point3d Centroid(this Solid3d obj) => obj.MassProperties.Centroid;
    }
}
