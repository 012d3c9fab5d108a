// A plain stand-in for the GeometryGym IFC library (GeometryGym.Ifc), written for this project: no registry serves it here.
// Only the members vallavan's IfcExportManager calls. Each entity made on a DatabaseIfc gets a STEP number; WriteFile writes
// them as an IFC4 STEP file, with the spatial tree (project > site > building > storeys > elements) as relationships.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace GeometryGym.Ifc
{
    public class DatabaseIfc
    {
        internal readonly List<BaseClassIfc> Entities = new List<BaseClassIfc>();
        internal IfcGeometricRepresentationContext Context;
        private int next;
        public DatabaseIfc() { Factory = new FactoryIfc(this); Context = new IfcGeometricRepresentationContext(this); }
        public FactoryIfc Factory { get; }
        internal int Add(BaseClassIfc e) { Entities.Add(e); return ++next; }

        public bool WriteFile(string fileName)
        {
            var rels = new List<BaseClassIfc>();
            foreach (var parent in Entities.OfType<IfcSpatialElement>().Cast<IfcObjectDefinition>().Concat(Entities.OfType<IfcProject>()).ToList())
            {
                var parts = Entities.OfType<IfcObjectDefinition>().Where(o => o.Decomposes == parent).ToList();
                if (parts.Count > 0) rels.Add(new IfcRelAggregates(this, parent, parts));
                var held = Entities.OfType<IfcProduct>().Where(p => p.ContainedIn == parent).ToList();
                if (held.Count > 0) rels.Add(new IfcRelContainedInSpatialStructure(this, (IfcSpatialElement)parent, held));
            }
            var sb = new StringBuilder();
            sb.Append("ISO-10303-21;\nHEADER;\nFILE_DESCRIPTION(('ViewDefinition [ReferenceView]'),'2;1');\n");
            sb.Append("FILE_NAME('" + Path.GetFileName(fileName) + "','" + DateTime.Now.ToString("s") + "',(''),(''),'','','');\n");
            sb.Append("FILE_SCHEMA(('IFC4'));\nENDSEC;\nDATA;\n");
            foreach (var e in Entities) sb.Append("#" + e.StepId + "=" + e.StepClass.ToUpperInvariant() + "(" + e.Args() + ");\n");
            sb.Append("ENDSEC;\nEND-ISO-10303-21;\n");
            File.WriteAllText(fileName, sb.ToString());
            return true;
        }

        internal static string Str(string s) => s == null ? "$" : "'" + s.Replace("'", "''") + "'";
        internal static string Num(double d) { var s = d.ToString("R", CultureInfo.InvariantCulture); return s.Contains(".") || s.Contains("E") ? s : s + "."; }
        internal static string Ref(BaseClassIfc e) => e == null ? "$" : "#" + e.StepId;
        internal static string List(IEnumerable<BaseClassIfc> es) => "(" + string.Join(",", es.Select(Ref)) + ")";
    }

    public class FactoryIfc
    {
        private readonly DatabaseIfc db;
        internal FactoryIfc(DatabaseIfc db) { this.db = db; }
        public IfcGeometricRepresentationSubContext SubContext(IfcGeometricRepresentationSubContext.SubContextIdentifier id)
            => new IfcGeometricRepresentationSubContext(db.Context, id);
    }

    public abstract class BaseClassIfc
    {
        protected BaseClassIfc(DatabaseIfc db) { Database = db; StepId = db.Add(this); }
        public DatabaseIfc Database { get; }
        public int StepId { get; }
        internal virtual string StepClass => GetType().Name;
        internal abstract string Args();
    }

    /// <summary>Entities with a GlobalId, Name and Description.</summary>
    public abstract class IfcRoot : BaseClassIfc
    {
        protected IfcRoot(DatabaseIfc db, string name) : base(db) { Name = name; GlobalId = Compress(Guid.NewGuid()); }
        public string GlobalId { get; }
        public string Name { get; set; }
        public string Description { get; set; }
        internal string RootArgs() => DatabaseIfc.Str(GlobalId) + ",$," + DatabaseIfc.Str(Name) + "," + DatabaseIfc.Str(Description);

        // the 22-character IFC form of a GUID: 128 bits in base 64 with IFC's alphabet, first digit from 2 bits
        private const string Digits = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz_$";
        private static string Compress(Guid g)
        {
            var b = g.ToByteArray(); var v = new System.Numerics.BigInteger(b.Reverse().Concat(new byte[] { 0 }).ToArray());
            var c = new char[22];
            for (int i = 21; i >= 0; i--) { c[i] = Digits[(int)(v % 64)]; v /= 64; }
            return new string(c);
        }
    }

    public abstract class IfcObjectDefinition : IfcRoot
    {
        protected IfcObjectDefinition(DatabaseIfc db, string name) : base(db, name) { }
        internal IfcObjectDefinition Decomposes;
    }

    public abstract class IfcObjectPlacement : BaseClassIfc { protected IfcObjectPlacement(DatabaseIfc db) : base(db) { } }

    public abstract class IfcProduct : IfcObjectDefinition
    {
        protected IfcProduct(DatabaseIfc db, string name, IfcObjectPlacement placement) : base(db, name) { ObjectPlacement = placement; }
        public IfcObjectPlacement ObjectPlacement { get; set; }
        public IfcProductDefinitionShape Representation { get; set; }
        internal IfcObjectDefinition ContainedIn;
        internal string ProductArgs() => RootArgs() + ",$," + DatabaseIfc.Ref(ObjectPlacement) + "," + DatabaseIfc.Ref(Representation);
    }

    public abstract class IfcSpatialElement : IfcProduct
    {
        protected IfcSpatialElement(IfcObjectDefinition host, string name, IfcObjectPlacement relTo, double z = 0)
            : base(host.Database, name, new IfcLocalPlacement(relTo, new IfcAxis2Placement3D(new IfcCartesianPoint(host.Database, 0, 0, z)))) { Decomposes = host; }
        internal override string Args() => ProductArgs() + ",$,.ELEMENT.";
    }

    public class IfcSite : IfcSpatialElement
    {
        public IfcSite(DatabaseIfc db, string name) : base(new IfcProject(db), name, null) { }
        internal override string Args() => base.Args() + ",$,$,$,$,$";
    }

    public class IfcUnitAssignment : BaseClassIfc
    {
        public enum Length { Millimetre, Centimetre, Metre }
        private readonly IfcSIUnit[] units;
        internal IfcUnitAssignment(DatabaseIfc db, Length length) : base(db)
        {
            units = new[] { new IfcSIUnit(db, ".LENGTHUNIT.", length == Length.Millimetre ? ".MILLI." : length == Length.Centimetre ? ".CENTI." : "$", ".METRE."),
                new IfcSIUnit(db, ".AREAUNIT.", "$", ".SQUARE_METRE."), new IfcSIUnit(db, ".VOLUMEUNIT.", "$", ".CUBIC_METRE."), new IfcSIUnit(db, ".PLANEANGLEUNIT.", "$", ".RADIAN.") };
        }
        internal override string Args() => DatabaseIfc.List(units);
    }

    internal class IfcSIUnit : BaseClassIfc
    {
        private readonly string type, prefix, name;
        internal IfcSIUnit(DatabaseIfc db, string type, string prefix, string name) : base(db) { this.type = type; this.prefix = prefix; this.name = name; }
        internal override string Args() => "*," + type + "," + prefix + "," + name;
    }

    public class IfcProject : IfcObjectDefinition
    {
        private IfcUnitAssignment units;
        internal IfcProject(DatabaseIfc db) : base(db, null) { }
        /// <summary>Names the project that the site was made in, and gives it its units.</summary>
        public IfcProject(IfcSite site, string name, IfcUnitAssignment.Length length) : base(site.Database, name)
        {
            // the site was made first, in a project of its own: this one takes its place
            site.Database.Entities.Remove(site.Decomposes); site.Decomposes = this;
            units = new IfcUnitAssignment(site.Database, length);
        }
        internal override string Args() => RootArgs() + ",$,$,$," + DatabaseIfc.List(new BaseClassIfc[] { Database.Context }) + "," + DatabaseIfc.Ref(units);
    }

    public class IfcBuilding : IfcSpatialElement
    {
        public IfcBuilding(IfcSite site, string name) : base(site, name, site.ObjectPlacement) { }
        internal override string Args() => base.Args() + ",$,$,$";
    }

    public class IfcBuildingStorey : IfcSpatialElement
    {
        private readonly double elevation;
        /// <summary>A storey placed at the elevation its caller gives, in the building.</summary>
        public IfcBuildingStorey(IfcBuilding building, string name, double elevation) : base(building, name, building.ObjectPlacement, elevation) { this.elevation = elevation; }
        internal override string Args() => base.Args() + "," + DatabaseIfc.Num(elevation);
    }

    public class IfcCartesianPoint : BaseClassIfc
    {
        private readonly double x, y, z;
        public IfcCartesianPoint(DatabaseIfc db, double x, double y, double z) : base(db) { this.x = x; this.y = y; this.z = z; }
        internal override string Args() => "(" + DatabaseIfc.Num(x) + "," + DatabaseIfc.Num(y) + "," + DatabaseIfc.Num(z) + ")";
    }

    public class IfcAxis2Placement3D : BaseClassIfc
    {
        private readonly IfcCartesianPoint location;
        public IfcAxis2Placement3D(IfcCartesianPoint location) : base(location.Database) { this.location = location; }
        internal override string Args() => DatabaseIfc.Ref(location) + ",$,$";
    }

    public class IfcLocalPlacement : IfcObjectPlacement
    {
        private readonly IfcObjectPlacement relTo; private readonly IfcAxis2Placement3D axes;
        public IfcLocalPlacement(IfcObjectPlacement relativeTo, IfcAxis2Placement3D placement) : base(placement.Database) { relTo = relativeTo; axes = placement; }
        internal override string Args() => DatabaseIfc.Ref(relTo) + "," + DatabaseIfc.Ref(axes);
    }

    /// <summary>Building elements, placed in a storey.</summary>
    public abstract class IfcBuiltElement : IfcProduct
    {
        protected IfcBuiltElement(IfcSpatialElement host, IfcObjectPlacement placement, IfcProductDefinitionShape representation)
            : base(host.Database, null, placement) { ContainedIn = host; Representation = representation; }
        internal override string Args() => ProductArgs() + ",$,$";
    }
    public class IfcColumn : IfcBuiltElement { public IfcColumn(IfcSpatialElement host, IfcObjectPlacement p, IfcProductDefinitionShape r) : base(host, p, r) { } }
    public class IfcSlab : IfcBuiltElement { public IfcSlab(IfcSpatialElement host, IfcObjectPlacement p, IfcProductDefinitionShape r) : base(host, p, r) { } }
    public class IfcBeam : IfcBuiltElement { public IfcBeam(IfcSpatialElement host, IfcObjectPlacement p, IfcProductDefinitionShape r) : base(host, p, r) { } }
    public class IfcFooting : IfcBuiltElement
    {
        public IfcFooting(IfcSpatialElement host, IfcObjectPlacement p, IfcProductDefinitionShape r) : base(host, p, r) { }
        internal override string Args() => ProductArgs() + ",$,.NOTDEFINED.";
    }
    public class IfcWall : IfcBuiltElement { public IfcWall(IfcSpatialElement host, IfcObjectPlacement p, IfcProductDefinitionShape r) : base(host, p, r) { } }
    public class IfcStair : IfcBuiltElement { public IfcStair(IfcSpatialElement host, IfcObjectPlacement p, IfcProductDefinitionShape r) : base(host, p, r) { } }
    public class IfcBuildingElementProxy : IfcBuiltElement { public IfcBuildingElementProxy(IfcSpatialElement host, IfcObjectPlacement p, IfcProductDefinitionShape r) : base(host, p, r) { } }

    public class IfcGeometricRepresentationContext : BaseClassIfc
    {
        private readonly IfcAxis2Placement3D origin;
        internal IfcGeometricRepresentationContext(DatabaseIfc db) : base(db) { origin = new IfcAxis2Placement3D(new IfcCartesianPoint(db, 0, 0, 0)); }
        internal override string Args() => "'Model','Model',3,1.E-05," + DatabaseIfc.Ref(origin) + ",$";
    }

    public class IfcGeometricRepresentationSubContext : BaseClassIfc
    {
        public enum SubContextIdentifier { Axis, Body, Box, FootPrint }
        private readonly IfcGeometricRepresentationContext parent; private readonly SubContextIdentifier id;
        internal IfcGeometricRepresentationSubContext(IfcGeometricRepresentationContext parent, SubContextIdentifier id) : base(parent.Database) { this.parent = parent; this.id = id; }
        internal override string Args() => DatabaseIfc.Str(id.ToString()) + ",'Model',*,*,*,*," + DatabaseIfc.Ref(parent) + ",$,.MODEL_VIEW.,$";
    }

    public class IfcBlock : BaseClassIfc
    {
        private readonly IfcAxis2Placement3D position; private readonly double x, y, z;
        public IfcBlock(IfcAxis2Placement3D position, double xLength, double yLength, double zLength) : base(position.Database) { this.position = position; x = xLength; y = yLength; z = zLength; }
        internal override string Args() => DatabaseIfc.Ref(position) + "," + DatabaseIfc.Num(x) + "," + DatabaseIfc.Num(y) + "," + DatabaseIfc.Num(z);
    }

    public class IfcShapeRepresentation : BaseClassIfc
    {
        private readonly IfcCsgSolid item;
        public IfcShapeRepresentation(IfcBlock item) : base(item.Database) { this.item = new IfcCsgSolid(item); }
        public IfcGeometricRepresentationSubContext ContextOfItems { get; set; }
        internal override string Args() => DatabaseIfc.Ref(ContextOfItems) + ",'Body','CSG'," + DatabaseIfc.List(new BaseClassIfc[] { item });
    }

    internal class IfcCsgSolid : BaseClassIfc
    {
        private readonly IfcBlock block;
        internal IfcCsgSolid(IfcBlock block) : base(block.Database) { this.block = block; }
        internal override string Args() => DatabaseIfc.Ref(block);
    }

    public class IfcProductDefinitionShape : BaseClassIfc
    {
        private readonly IfcShapeRepresentation rep;
        public IfcProductDefinitionShape(IfcShapeRepresentation rep) : base(rep.Database) { this.rep = rep; }
        internal override string Args() => "$,$," + DatabaseIfc.List(new BaseClassIfc[] { rep });
    }

    public class IfcColourRgb : BaseClassIfc
    {
        private readonly double r, g, b;
        public IfcColourRgb(DatabaseIfc db, double red, double green, double blue) : base(db) { r = red; g = green; b = blue; }
        internal override string Args() => "$," + DatabaseIfc.Num(r) + "," + DatabaseIfc.Num(g) + "," + DatabaseIfc.Num(b);
    }

    public class IfcSurfaceStyleRendering : BaseClassIfc
    {
        private readonly IfcColourRgb colour;
        public IfcSurfaceStyleRendering(IfcColourRgb colour) : base(colour.Database) { this.colour = colour; }
        internal override string Args() => DatabaseIfc.Ref(colour) + ",0.,$,$,$,$,$,$,.NOTDEFINED.";
    }

    public class IfcSurfaceStyle : BaseClassIfc
    {
        private readonly IfcSurfaceStyleRendering rendering;
        public IfcSurfaceStyle(IfcSurfaceStyleRendering rendering) : base(rendering.Database) { this.rendering = rendering; }
        public string Name { get; set; }
        internal override string Args() => DatabaseIfc.Str(Name) + ",.BOTH.," + DatabaseIfc.List(new BaseClassIfc[] { rendering });
    }

    public class IfcStyledItem : BaseClassIfc
    {
        private readonly BaseClassIfc item; private readonly IfcSurfaceStyle style;
        public IfcStyledItem(IfcBlock item, IfcSurfaceStyle style) : base(item.Database) { this.item = item; this.style = style; }
        internal override string Args() => DatabaseIfc.Ref(item) + "," + DatabaseIfc.List(new BaseClassIfc[] { style }) + ",$";
    }

    /// <summary>Property values, written as typed STEP values.</summary>
    public abstract class IfcValue
    {
        internal abstract string Step();
    }
    public class IfcLengthMeasure : IfcValue { private readonly double v; public IfcLengthMeasure(double value) { v = value; } internal override string Step() => "IFCLENGTHMEASURE(" + DatabaseIfc.Num(v) + ")"; }
    public class IfcVolumeMeasure : IfcValue { private readonly double v; public IfcVolumeMeasure(double value) { v = value; } internal override string Step() => "IFCVOLUMEMEASURE(" + DatabaseIfc.Num(v) + ")"; }
    public class IfcLabel : IfcValue { private readonly string v; public IfcLabel(string value) { v = value; } internal override string Step() => "IFCLABEL(" + DatabaseIfc.Str(v) + ")"; }
    public class IfcIdentifier : IfcValue { private readonly string v; public IfcIdentifier(string value) { v = value; } internal override string Step() => "IFCIDENTIFIER(" + DatabaseIfc.Str(v) + ")"; }

    public class IfcPropertySingleValue : BaseClassIfc
    {
        private readonly string name; private readonly IfcValue value;
        public IfcPropertySingleValue(DatabaseIfc db, string name, IfcValue value) : base(db) { this.name = name; this.value = value; }
        internal override string Args() => DatabaseIfc.Str(name) + ",$," + (value == null ? "$" : value.Step()) + ",$";
    }

    public class IfcPropertySet : IfcRoot
    {
        private readonly List<IfcPropertySingleValue> props = new List<IfcPropertySingleValue>();
        public IfcPropertySet(DatabaseIfc db, string name) : base(db, name) { }
        public void AddProperty(IfcPropertySingleValue property) { props.Add(property); }
        internal override string Args() => RootArgs() + "," + DatabaseIfc.List(props);
    }

    public class IfcRelDefinesByProperties : IfcRoot
    {
        private readonly IfcObjectDefinition obj; private readonly IfcPropertySet pset;
        public IfcRelDefinesByProperties(IfcObjectDefinition related, IfcPropertySet propertySet) : base(related.Database, null) { obj = related; pset = propertySet; }
        internal override string Args() => RootArgs() + "," + DatabaseIfc.List(new BaseClassIfc[] { obj }) + "," + DatabaseIfc.Ref(pset);
    }

    internal class IfcRelAggregates : IfcRoot
    {
        private readonly IfcObjectDefinition whole; private readonly List<IfcObjectDefinition> parts;
        internal IfcRelAggregates(DatabaseIfc db, IfcObjectDefinition whole, List<IfcObjectDefinition> parts) : base(db, null) { this.whole = whole; this.parts = parts; }
        internal override string Args() => RootArgs() + "," + DatabaseIfc.Ref(whole) + "," + DatabaseIfc.List(parts);
    }

    internal class IfcRelContainedInSpatialStructure : IfcRoot
    {
        private readonly IfcSpatialElement structure; private readonly List<IfcProduct> elements;
        internal IfcRelContainedInSpatialStructure(DatabaseIfc db, IfcSpatialElement structure, List<IfcProduct> elements) : base(db, null) { this.structure = structure; this.elements = elements; }
        internal override string Args() => RootArgs() + "," + DatabaseIfc.List(elements) + "," + DatabaseIfc.Ref(structure);
    }
}
