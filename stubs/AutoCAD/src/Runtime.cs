// A plain stand-in for AutoCAD's .NET API (Runtime), written for this project: the attributes the host
// uses to find commands and the extension application, the error type and class descriptors.
using System;

namespace Autodesk.AutoCAD.Runtime
{
    [Flags]
    public enum CommandFlags
    {
        Modal = 0, Transparent = 1, UsePickSet = 2, Redraw = 4, Undefined = 512, Defun = 2048, Session = 2097152
    }

    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed partial class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) { GlobalName = globalName; }
        public CommandMethodAttribute(string globalName, CommandFlags flags) { GlobalName = globalName; Flags = flags; }
        public CommandMethodAttribute(string groupName, string globalName, CommandFlags flags) { GroupName = groupName; GlobalName = globalName; Flags = flags; }
        public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags) { GroupName = groupName; GlobalName = globalName; LocalizedNameId = localizedNameId; Flags = flags; }
        public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags, Type contextMenuExtensionType) : this(groupName, globalName, localizedNameId, flags) { }
        public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags, string helpTopic) : this(groupName, globalName, localizedNameId, flags) { HelpTopic = helpTopic; }
        public string GlobalName { get; }
        public string GroupName { get; }
        public string LocalizedNameId { get; }
        public CommandFlags Flags { get; }
        public string HelpTopic { get; }
    }

    [AttributeUsage(AttributeTargets.Assembly)]
    public sealed partial class ExtensionApplicationAttribute : Attribute
    {
        public ExtensionApplicationAttribute(Type type) { Type = type; }
        public Type Type { get; }
    }

    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed partial class CommandClassAttribute : Attribute
    {
        public CommandClassAttribute(Type type) { Type = type; }
        public Type Type { get; }
    }

    public partial interface IExtensionApplication
    {
        void Initialize();
        void Terminate();
    }

    public enum ErrorStatus
    {
        OK = 0, NotImplementedYet, NotApplicable, InvalidInput, KeyNotFound, DuplicateKey, NullObjectId, NullObjectPointer,
        WasErased, WasOpenedForWrite, NotOpenForWrite, NotOpenForRead, InvalidIndex, DuplicateRecordName, OnLockedLayer,
        WrongDatabase, NoDatabase, UserBreak, FileNotFound, FileAccessErr, NoActiveTransactions, InvalidKey, NotInDatabase,
        WrongObjectType, IllegalReplacement, InvalidDxfCode, LockViolation, CannotBeErasedByCaller, OutOfRange,
        NotThatKindOfClass, DegenerateGeometry, InvalidExtents, NoInputFiles, NullEntityPointer, NotImplemented
    }

    public partial class Exception : System.Exception
    {
        public Exception() : this(ErrorStatus.NotApplicable) { }
        public Exception(ErrorStatus status) : base(status.ToString()) { ErrorStatus = status; }
        public Exception(ErrorStatus status, string message) : base(message) { ErrorStatus = status; }
        public ErrorStatus ErrorStatus { get; }
    }

    public partial class DisposableWrapper : MarshalByRefObject, IDisposable
    {
        public bool IsDisposed { get; private set; }
        public IntPtr UnmanagedObject => IntPtr.Zero;
        public void Dispose() { IsDisposed = true; GC.SuppressFinalize(this); }
        protected virtual void DeleteUnmanagedObject() { }
    }

    public partial class RXObject : DisposableWrapper, ICloneable
    {
        public static RXClass GetClass(Type t) => RXClass.GetClass(t);
        public virtual object Clone() => MemberwiseClone();
    }

    public sealed partial class RXClass : RXObject
    {
        private static readonly System.Collections.Generic.Dictionary<Type, RXClass> all = new System.Collections.Generic.Dictionary<Type, RXClass>();
        private RXClass(Type t) { Type = t; }
        public Type Type { get; }
        public static RXClass GetClass(Type t) { lock (all) { if (!all.TryGetValue(t, out var c)) all[t] = c = new RXClass(t); return c; } }
        public string Name => "AcDb" + Type.Name;
        public string DxfName => DxfNames.Of(Type);
        public string AppName => "ObjectDBX Classes";
        public bool IsDerivedFrom(RXClass other) => other.Type.IsAssignableFrom(Type);
        public override bool Equals(object o) => o is RXClass c && c.Type == Type;
        public override int GetHashCode() => Type.GetHashCode();
        public static bool operator ==(RXClass a, RXClass b) => ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b);
        public static bool operator !=(RXClass a, RXClass b) => !(a == b);
        public override string ToString() => Name;
    }

    internal static partial class DxfNames
    {
        public static string Of(Type t)
        {
            switch (t.Name)
            {
                case "Polyline": return "LWPOLYLINE";
                case "Polyline2d": return "POLYLINE";
                case "Polyline3d": return "POLYLINE";
                case "DBText": return "TEXT";
                case "BlockReference": return "INSERT";
                case "AttributeDefinition": return "ATTDEF";
                case "AttributeReference": return "ATTRIB";
                case "DBPoint": return "POINT";
                case "RotatedDimension": case "AlignedDimension": case "RadialDimension": case "DiametricDimension":
                case "ArcDimension": case "LineAngularDimension2": case "Point3AngularDimension": case "OrdinateDimension": return "DIMENSION";
                case "Solid3d": return "3DSOLID";
                case "MLeader": return "MULTILEADER";
                case "Xline": return "XLINE";
                default: return t.Name.ToUpperInvariant();
            }
        }
    }
}
