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
        public static void SetFocusToDwgView() { }
        public static void PostCommandPrompt() { }
        public static bool IsCommandActive(string name) => string.Equals(Host.CurrentCommand, name, StringComparison.OrdinalIgnoreCase);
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
    public partial class DsdEntry
    {
        public string DwgName { get; set; }
        public string Layout { get; set; }
        public string Title { get; set; }
        public string NpsSourceDwg { get; set; }
        public string Nps { get; set; }
    }
    public partial class DsdEntryCollection : List<DsdEntry> { }
    public enum SheetType { SinglePdf = 0, MultiPdf = 1, SingleDwf = 2, MultiDwf = 3, OriginalDevice = 4 }
    public partial class DsdData : IDisposable
    {
        private DsdEntryCollection entries = new DsdEntryCollection();
        public void SetDsdEntryCollection(DsdEntryCollection c) { entries = c; }
        public DsdEntryCollection GetDsdEntryCollection() => entries;
        public string ProjectPath { get; set; }
        public string LogFilePath { get; set; }
        public SheetType SheetType { get; set; }
        public int NumberOfCopies { get; set; } = 1;
        public string DestinationName { get; set; }
        public bool IsHomogeneous { get; set; }
        public bool PromptForDwfName { get; set; }
        public string SheetSetName { get; set; }
        public void WriteDsd(string path) { System.IO.File.WriteAllLines(path, entries.Select(e => e.DwgName + "|" + e.Layout)); }
        public void ReadDsd(string path) { }
        public void SetUnrecognizedData(string a, string b) { }
        public void Dispose() { }
    }
    public partial class Publisher
    {
        public void PublishExecute(DsdData data, object config) { foreach (var e in data.GetDsdEntryCollection()) Host.Write("\n[publish] " + e.DwgName + " " + e.Layout + " -> " + data.DestinationName); }
        public void PublishDsd(string dsdFile, object dialog) { Host.Write("\n[publish] " + dsdFile); }
    }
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
    /// <summary>The boundary of a solid or region: here only its box (no modeller).</summary>
    public partial class Brep : IDisposable
    {
        public Brep(Entity e) { Entity = e; }
        public Entity Entity { get; }
        public Extents3d BoundBlock => Entity.GeometricExtents;
        public IEnumerable<Face> Faces => new Face[0];
        public void Dispose() { }
    }
    public partial class Face { }
}

namespace Autodesk.AutoCAD.Internal
{
    public static partial class DocumentCollectionExtension { }
}
