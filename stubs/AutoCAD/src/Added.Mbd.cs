// Stand-in for AutoCAD's .NET API (see README): members the vallavan area mbd (Mat_Bang_Dam) calls that the rest lacks.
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
