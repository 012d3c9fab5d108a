// A plain stand-in for AutoCAD's .NET API (GraphicsInterface), written for this project. Nothing is
// drawn on a screen: jigs and transients hand their geometry here and it is kept, not rendered.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract partial class Drawable : RXObject
    {
        public virtual ObjectId Id => ObjectId.Null;
        public virtual bool IsPersistent => false;
        /// <summary>The extents of an entity (Panel_in_place's labels read them through Drawable); null for other objects.</summary>
        public Autodesk.AutoCAD.DatabaseServices.Extents3d? Bounds => (this as Autodesk.AutoCAD.DatabaseServices.Entity)?.Bounds;
        public virtual int SetAttributes(DrawableTraits traits) => 0;
        protected virtual bool SubWorldDraw(WorldDraw wd) => true;
        protected virtual void SubViewportDraw(ViewportDraw vd) { }
        internal bool CallWorldDraw(WorldDraw wd) => SubWorldDraw(wd);
    }

    public partial class DrawableTraits { }

    public partial struct FontDescriptor
    {
        public FontDescriptor(string typeFace, bool bold, bool italic, int characterSet, int pitchAndFamily)
        { TypeFace = typeFace; Bold = bold; Italic = italic; CharacterSet = characterSet; PitchAndFamily = pitchAndFamily; }
        public string TypeFace { get; }
        public bool Bold { get; }
        public bool Italic { get; }
        public int CharacterSet { get; }
        public int PitchAndFamily { get; }
    }

    /// <summary>Keeps what a jig or transient draws (the entities and the number of primitives).</summary>
    public partial class WorldGeometry
    {
        internal readonly List<object> drawn = new List<object>();
        public bool Draw(Drawable d) { drawn.Add(d); return true; }
        public bool Polyline(Point3dCollection pts, Vector3d normal, IntPtr subEntMarker) { drawn.Add(pts); return true; }
        public bool Polyline(Point3dCollection pts, Vector3d normal, long subEntMarker) { drawn.Add(pts); return true; }
        public bool Polygon(Point3dCollection pts) { drawn.Add(pts); return true; }
        public bool WorldLine(Point3d a, Point3d b) { drawn.Add(new[] { a, b }); return true; }
        public bool Circle(Point3d center, double radius, Vector3d normal) { drawn.Add(center); return true; }
        public bool Text(Point3d position, Vector3d normal, Vector3d direction, double height, double width, double oblique, string message) { drawn.Add(message); return true; }
        public void PushModelTransform(Matrix3d m) { }
        public void PopModelTransform() { }
    }

    public partial class WorldDraw
    {
        public WorldGeometry Geometry { get; } = new WorldGeometry();
    }
    public partial class ViewportDraw : WorldDraw { }

    public enum TransientDrawingMode { DirectShortTerm = 0, DirectTopmost = 1, Main = 2, Highlight = 3, Contrast = 4 }

    /// <summary>Holds the transients a plug-in adds; they are never shown.</summary>
    public partial class TransientManager : RXObject
    {
        public static TransientManager CurrentTransientManager { get; } = new TransientManager();
        internal readonly List<Drawable> items = new List<Drawable>();
        public bool AddTransient(Drawable d, TransientDrawingMode mode, int subDrawingMode, IntegerCollection viewportNumbers) { items.Add(d); return true; }
        public bool EraseTransient(Drawable d, IntegerCollection viewportNumbers) => items.Remove(d);
        public void UpdateTransient(Drawable d, IntegerCollection viewportNumbers) { }
    }
}
