// A plain stand-in for AutoCAD's .NET API, written for this project: wrappers compare by reference.
namespace Autodesk.AutoCAD.Runtime
{
    public partial class DisposableWrapper
    {
        /// <summary>Wrappers compare by reference, as AutoCAD's do (e.g. `ResultBuffer &lt;&gt; Nothing`).</summary>
        public static bool operator ==(DisposableWrapper a, DisposableWrapper b) => ReferenceEquals(a, b);
        public static bool operator !=(DisposableWrapper a, DisposableWrapper b) => !ReferenceEquals(a, b);
    }
}
