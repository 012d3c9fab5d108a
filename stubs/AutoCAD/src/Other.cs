// A plain stand-in for AutoCAD's .NET API (publishing, UI bindings, progress meter and the internal
// helpers the project names), written for this project. Plotting is in Plotting.cs.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AcStandIn;

namespace Autodesk.AutoCAD.Runtime
{
    public partial class ProgressMeter : IDisposable
    {
        public void Start() { }
        public void Start(string message) { }
        public void SetLimit(int max) { }
        public void MeterProgress() { }
        public void Stop() { }
        public void Dispose() { }
    }
}

namespace Autodesk.AutoCAD.Internal
{
    public static partial class Utils
    {
        /// <summary>The last entity of the current space.</summary>
        public static ObjectId EntLast() => Host.SpaceEntities(HostApplicationServices.WorkingDatabase).Select(e => e.ObjectId).LastOrDefault();
    }
}

namespace Autodesk.AutoCAD.Windows.Data
{
    /// <summary>The names of a drawing's tables, for binding lists.</summary>
    public partial class DataItemCollection : IEnumerable, INotifyCollectionChanged
    {
        private readonly Func<IEnumerable<string>> names;
        internal DataItemCollection(Func<IEnumerable<string>> f) { names = f; }
        public int Count => names().Count();
        public object this[int i] => new NamedItem(names().ElementAt(i));
        public IEnumerator GetEnumerator() => names().Select(n => (object)new NamedItem(n)).GetEnumerator();
        public event NotifyCollectionChangedEventHandler CollectionChanged;
    }

    public partial class NamedItem
    {
        public NamedItem(string name) { Name = name; }
        public string Name { get; }
        public override string ToString() => Name;
    }

    public partial class DataBindings
    {
        public DataItemCollections Collections { get; } = new DataItemCollections();
    }

    public partial class DataItemCollections
    {
        private static IEnumerable<string> Names(Func<Database, ObjectId> table)
        {
            var db = HostApplicationServices.WorkingDatabase;
            foreach (var id in (SymbolTable)table(db).obj) if (id.obj is SymbolTableRecord r && !r.IsErased && !(r is BlockTableRecord b && (b.IsLayout || b.IsAnonymous))) yield return r.Name;
        }
        public DataItemCollection Layers => new DataItemCollection(() => Names(d => d.LayerTableId));
        public DataItemCollection TextStyles => new DataItemCollection(() => Names(d => d.TextStyleTableId));
        public DataItemCollection DimensionStyles => new DataItemCollection(() => Names(d => d.DimStyleTableId));
        public DataItemCollection Blocks => new DataItemCollection(() => Names(d => d.BlockTableId));
        public DataItemCollection Linetypes => new DataItemCollection(() => Names(d => d.LinetypeTableId));
    }
}

namespace Autodesk.AutoCAD.ApplicationServices
{
    public static partial class Application
    {
        public static Windows.Data.DataBindings UIBindings { get; } = new Windows.Data.DataBindings();
    }
}

namespace Autodesk.AutoCAD.Windows
{
    public partial class PaletteActivatedEventArgs : EventArgs
    {
        public PaletteActivatedEventArgs(Palette activated, Palette deactivated) { Activated = activated; Deactivated = deactivated; }
        public Palette Activated { get; }
        public Palette Deactivated { get; }
    }
}

namespace Autodesk.AutoCAD.Publishing
{
}

namespace Autodesk.AutoCAD.GraphicsSystem
{
    public partial class Manager { }
    public partial class View : IDisposable { public void Dispose() { } }
    public partial class Device { }
    public partial class Model { }
}

namespace Autodesk.AutoCAD.BoundaryRepresentation
{
    /// <summary>The boundary of a solid or region: its box, and a solid's faces (a solid here is a box: six planar faces).</summary>
    public partial class Brep : IDisposable
    {
        public Brep(Entity e) { Entity = e; }
        public Entity Entity { get; }
        public IEnumerable<Face> Faces
        {
            get { var c = new DBObjectCollection(); if (Entity is Solid3d s) s.Explode(c); return c.Cast<Region>().Select(r => new Face { region = r }).ToList(); }
        }
        public void Dispose() { }
    }
    public partial class Face { internal Region region; }
}

namespace Autodesk.AutoCAD.Internal
{
    public static partial class DocumentCollectionExtension { }
}
