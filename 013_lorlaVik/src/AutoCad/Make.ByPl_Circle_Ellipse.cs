/*
 * Builds 3D solids from a profile curve. Each method first converts the curve to a region and
 * returns null if that gives none. Otherwise it returns a new Solid3d, either swept along a path
 * entity or extruded along a vector.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.PlottingServices;
using lorlaVik.IO;
using System.Security.Policy;
using System.Windows;
using Entity = Autodesk.AutoCAD.DatabaseServices.Entity;
using Point3d = Autodesk.AutoCAD.Geometry.Point3d;


namespace lorlaVik.AutoCad
{
    public static class Make3ds
    {
        public static Solid3d Swept(this Curve cv, Entity ent)
        {
            Region rg = cv.ToRegion();
            if (rg != null)
            {
                Solid3d solid3D = new Solid3d();
                solid3D.CreateSweptSolid(rg, ent, new SweepOptions());
                return solid3D;
            }
            return null;
        }
        public static Solid3d Extrude(this Curve cv, double x, double y, double z)
        {
            Region rg = cv.ToRegion();
            if (rg != null)
            {
                Solid3d solid3D = new Solid3d();
                solid3D.CreateExtrudedSolid(rg, new Vector3d(x, y, z), new SweepOptions());
                return solid3D;
            }
            return null;
        }
        /// <summary>
        /// Extrudes along Z only, so Extrude(5) uses the vector (0, 0, 5).
        /// </summary>
        public static Solid3d Extrude(this Curve cv, double z = 0) => Extrude(cv, 0, 0, z);
    }
}
