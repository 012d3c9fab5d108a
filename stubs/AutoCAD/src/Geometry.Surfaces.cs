// A plain stand-in for AutoCAD's .NET API, written for this project: the surfaces of a solid's faces, a face's Brep from
// its subentity path, and adding an element to a multiline style.
using System.Collections.Generic;
using System.Linq;

namespace Autodesk.AutoCAD.DatabaseServices
{
    public static class MlineStyleElementListExtensions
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
    /// <summary>A surface of a face. A face here is planar (a solid is a box): its surface is its plane, with the box of
    /// the face's points in the plane's axes as the envelope of its parameters.</summary>
    public partial class Surface
    {
        internal Plane plane = new Plane();
        internal Interval u = new Interval(0, 1, 1e-10), v = new Interval(0, 1, 1e-10);
        public Interval[] GetEnvelope() => new[] { u, v };
    }
    public partial class ExternalBoundedSurface : Surface
    {
        public bool IsCylinder => BaseSurface is Cylinder;
        public Surface BaseSurface { get; set; }
    }
    /// <summary>A cylinder's surface over an angle range, all round unless narrowed.</summary>
    public partial class Cylinder : Surface
    {
        internal double startAngle = -System.Math.PI, endAngle = System.Math.PI;
        public bool IsClosed() => endAngle - startAngle >= 2 * System.Math.PI - 1e-9;
    }
    public partial class PointOnSurface
    {
        readonly Surface surface;
        public PointOnSurface(Surface surface, Point2d param) { this.surface = surface; }
        public Vector3d GetNormal(Point2d param) => surface.plane.Normal;
        public Point3d GetPoint(Point2d param) => surface.plane.EvaluatePoint(param);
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
        /// <summary>The face's plane bounded by the face.</summary>
        public Autodesk.AutoCAD.Geometry.Surface Surface
        {
            get
            {
                var pts = region.ExtentPoints().ToList();
                var plane = new Autodesk.AutoCAD.Geometry.Plane(pts[0], region.Normal);
                var uv = pts.Select(p => plane.ToPlane(p)).ToList();
                var u = new Autodesk.AutoCAD.Geometry.Interval(uv.Min(q => q.X), uv.Max(q => q.X), 1e-10);
                var v = new Autodesk.AutoCAD.Geometry.Interval(uv.Min(q => q.Y), uv.Max(q => q.Y), 1e-10);
                return new Autodesk.AutoCAD.Geometry.ExternalBoundedSurface { plane = plane, u = u, v = v, BaseSurface = new Autodesk.AutoCAD.Geometry.Surface { plane = plane, u = u, v = v } };
            }
        }
    }
}
