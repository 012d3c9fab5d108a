// A plain stand-in for AutoCAD's .NET API, written for this project: members that 012_PrireTia calls and the
// rest of the stand-in lacks.
using System.Collections.Generic;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public static class MlineStyleElementsPrireTia
    {
        /// <summary>MlineStyle.Elements.Add(element, checkIfExists): a second element of the same offset is not added when checked.</summary>
        public static int Add(this List<MlineStyleElement> elements, MlineStyleElement e, bool checkIfExists)
        {
            if (checkIfExists) { var i = elements.FindIndex(x => x.Offset == e.Offset); if (i >= 0) return i; }
            elements.Add(e);
            return elements.Count - 1;
        }
    }
}

namespace Autodesk.AutoCAD.Geometry
{
    /// <summary>A surface of a face: no modeller here, so only the types and their plain parameters.</summary>
    public partial class Surface
    {
        public Interval[] GetEnvelope() => new[] { new Interval(0, 1, 1e-10), new Interval(0, 1, 1e-10) };
    }
    public partial class ExternalBoundedSurface : Surface
    {
        public bool IsCylinder => BaseSurface is Cylinder;
        public Surface BaseSurface { get; set; }
    }
    public partial class Cylinder : Surface
    {
        public bool IsClosed() => true;
    }
    public partial class PointOnSurface
    {
        readonly Surface surface;
        public PointOnSurface(Surface surface, Point2d param) { this.surface = surface; }
        public Vector3d GetNormal(Point2d param) => Vector3d.ZAxis;
        public Point3d GetPoint(Point2d param) => new Point3d(param.X, param.Y, 0);
    }
}

namespace Autodesk.AutoCAD.BoundaryRepresentation
{
    public partial class Brep
    {
        public Brep(Autodesk.AutoCAD.DatabaseServices.FullSubentityPath path) : this((Autodesk.AutoCAD.DatabaseServices.Entity)path.GetObjectIds()[0].GetObject(Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)) { }
    }
    public partial class Face
    {
        public Autodesk.AutoCAD.Geometry.Surface Surface => null;
    }
}
