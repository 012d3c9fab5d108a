// A plain stand-in for AutoCAD's .NET API, written for this project: objects compare by reference; a solid's principal axes.
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial class DBObject
    {
        /// <summary>Objects compare by reference, as AutoCAD's wrappers do.</summary>
        public static bool operator ==(DBObject a, DBObject b) => ReferenceEquals(a, b);
        public static bool operator !=(DBObject a, DBObject b) => !ReferenceEquals(a, b);
        public override bool Equals(object obj) => ReferenceEquals(this, obj);
        public override int GetHashCode() => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);
    }
}
namespace Autodesk.AutoCAD.DatabaseServices
{
    public partial struct Solid3dMassProperties
    {
        /// <summary>The stand-in's solids are axis boxes, so their principal axes are the coordinate axes.</summary>
        public Autodesk.AutoCAD.Geometry.Vector3d[] PrincipalAxes => new[] { Autodesk.AutoCAD.Geometry.Vector3d.XAxis, Autodesk.AutoCAD.Geometry.Vector3d.YAxis, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis };
    }
}
