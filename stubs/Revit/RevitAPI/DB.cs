// A plain stand-in for Revit's API (document, transactions, ids, categories, parameters, collectors,
// filters, joins), written for this project: only the members lanroRia calls. The document holds its
// elements in memory; a transaction that is not committed undoes its changes. Not the maker's code.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("RevitRunner")]

namespace Autodesk.Revit.Attributes
{
    public enum TransactionMode { Manual, ReadOnly }

    [AttributeUsage(AttributeTargets.Class)]
    public class TransactionAttribute : Attribute
    {
        public TransactionAttribute(TransactionMode mode) { }
    }
}

namespace Autodesk.Revit.DB
{
    public enum BuiltInCategory
    {
        INVALID = 0, OST_Walls = -100, OST_Floors, OST_StructuralColumns, OST_StructuralFraming, OST_StructuralFoundation,
        OST_Doors, OST_Windows, OST_Levels, OST_Grids, OST_Views
    }

    public enum BuiltInParameter
    {
        INVALID = 0, FAMILY_LEVEL_PARAM = -200, FAMILY_BASE_LEVEL_PARAM, FAMILY_BASE_LEVEL_OFFSET_PARAM, FAMILY_TOP_LEVEL_PARAM,
        FAMILY_TOP_LEVEL_OFFSET_PARAM, INSTANCE_REFERENCE_LEVEL_PARAM, LEVEL_PARAM, SCHEDULE_LEVEL_PARAM,
        FLOOR_HEIGHTABOVELEVEL_PARAM, FOUNDATION_LEVEL_PARAM, WALL_BASE_CONSTRAINT, WALL_USER_HEIGHT_PARAM, HOST_THICKNESS_PARAM
    }

    public class ElementId
    {
        public static readonly ElementId InvalidElementId = new ElementId(-1);
        internal ElementId(long id) { Value = id; }
        public long Value { get; }
        public override bool Equals(object o) => o is ElementId e && e.Value == Value;
        public override int GetHashCode() => Value.GetHashCode();
        public static bool operator ==(ElementId a, ElementId b) => a is null ? b is null : a.Equals(b);
        public static bool operator !=(ElementId a, ElementId b) => !(a == b);
        public override string ToString() => Value.ToString();
    }

    public class Category
    {
        static readonly Dictionary<BuiltInCategory, Category> all = new Dictionary<BuiltInCategory, Category>();
        Category(BuiltInCategory c, string name) { Id = new ElementId((long)c); Name = name; }
        public ElementId Id { get; }
        public string Name { get; }

        internal static Category Of(BuiltInCategory c)
        {
            if (!all.TryGetValue(c, out var cat))
            {
                string name = c.ToString().Substring(4);
                if (name.StartsWith("Structural")) name = "Structural " + name.Substring(10);
                all[c] = cat = new Category(c, name);
            }
            return cat;
        }
    }

    public class Parameter
    {
        readonly Element owner;
        internal readonly string Name;
        internal readonly BuiltInParameter BuiltIn;
        internal object Value;

        internal Parameter(Element owner, string name, BuiltInParameter bip, object value, bool readOnly)
        {
            this.owner = owner; Name = name; BuiltIn = bip; Value = value; IsReadOnly = readOnly;
        }

        public bool IsReadOnly { get; }
        public double AsDouble() => Value is double d ? d : 0;
        public ElementId AsElementId() => Value as ElementId ?? ElementId.InvalidElementId;
        public bool Set(double value) => Change(value);
        public bool Set(ElementId value) => Change(value);

        bool Change(object value)
        {
            if (IsReadOnly) throw new InvalidOperationException("The parameter is read-only.");
            object old = Value;
            owner.Document?.Changed(() => Value = old);
            Value = value;
            return true;
        }
    }

    public class ElementSet { }

    public class Reference
    {
        internal Reference(ElementId id) { ElementId = id; }
        internal ElementId ElementId { get; }
    }

    public class Element
    {
        internal List<Parameter> Parameters = new List<Parameter>();
        string name;

        internal Document Document { get; set; }
        public ElementId Id { get; internal set; } = ElementId.InvalidElementId;
        public Category Category { get; internal set; }
        public ElementId LevelId { get; internal set; } = ElementId.InvalidElementId;
        public Location Location { get; internal set; }

        /// <summary>Levels, views and types of one class and category keep their names unique.</summary>
        public virtual string Name
        {
            get => name;
            set
            {
                if (Document != null && new FilteredElementCollector(Document).Any(e => e != this && e.Name == value && SameKind(e)))
                    throw new ArgumentException("The name \"" + value + "\" is already in use.");
                string old = name;
                Document?.Changed(() => name = old);
                name = value;
            }
        }

        internal virtual bool SameKind(Element other) => false;

        /// <summary>The first name that the candidate numbering gives which no element of the same kind holds.</summary>
        internal string FreeName(Document doc, Func<int, string> candidate)
        {
            for (int i = 1; ; i++)
            {
                string n = candidate(i);
                if (!new FilteredElementCollector(doc).Any(e => e.Name == n && SameKind(e))) return n;
            }
        }
        internal virtual Solid GetSolid() => null;

        public Parameter LookupParameter(string name) => Parameters.FirstOrDefault(p => p.Name == name);
        public Parameter get_Parameter(BuiltInParameter bip) => Parameters.FirstOrDefault(p => p.BuiltIn == bip && bip != BuiltInParameter.INVALID);
        public BoundingBoxXYZ get_BoundingBox(View view) => GetSolid()?.Box();
        public GeometryElement get_Geometry(Options options) { var s = GetSolid(); return s == null ? null : new GeometryElement(s); }

        internal void Add(string name, object value) => Parameters.Add(new Parameter(this, name, BuiltInParameter.INVALID, value, false));
        internal void Add(BuiltInParameter bip, object value, bool readOnly = false) => Parameters.Add(new Parameter(this, bip.ToString(), bip, value, readOnly));
        internal double Num(BuiltInParameter bip) => get_Parameter(bip)?.AsDouble() ?? 0;
        internal double Elevation(BuiltInParameter bip) => (Document.GetElement(get_Parameter(bip).AsElementId()) as Level)?.Elevation ?? 0;
    }

    public class Location { }

    public class LocationCurve : Location
    {
        internal LocationCurve(Curve c) { Curve = c; }
        public Curve Curve { get; }
    }

    public class Document
    {
        internal readonly List<Element> Elements = new List<Element>();
        internal readonly List<Element[]> Joins = new List<Element[]>();
        internal List<Action> Undo;
        long nextId = 1;

        internal Document(string title) { Title = title; Create = new Creation.Document(this); }
        public string Title { get; }
        public Creation.Document Create { get; }

        public Element GetElement(ElementId id) => Elements.FirstOrDefault(e => e.Id == id);
        public Element GetElement(Reference r) => GetElement(r.ElementId);
        public void Regenerate() { }

        internal T Add<T>(T e) where T : Element
        {
            Changed(() => Elements.Remove(e));
            e.Document = this;
            e.Id = new ElementId(nextId++);
            Elements.Add(e);
            return e;
        }

        internal void Changed(Action undo)
        {
            if (Undo == null) throw new InvalidOperationException("Attempt to modify the model outside of a transaction.");
            Undo.Add(undo);
        }
    }

    public class Transaction : IDisposable
    {
        readonly Document doc;
        List<Action> log;

        public Transaction(Document doc, string name) { this.doc = doc; }

        public void Start()
        {
            if (doc.Undo != null) throw new InvalidOperationException("A transaction is already open.");
            log = doc.Undo = new List<Action>();
        }

        public void Commit() { doc.Undo = null; log = null; }

        /// <summary>A transaction disposed without a commit rolls back every change it made.</summary>
        public void Dispose()
        {
            if (log == null) return;
            for (int i = log.Count - 1; i >= 0; i--) log[i]();
            doc.Undo = null; log = null;
        }
    }

    public class FilteredElementCollector : IEnumerable<Element>
    {
        IEnumerable<Element> items;
        public FilteredElementCollector(Document doc) { items = doc.Elements.ToList(); }
        public FilteredElementCollector OfClass(Type type) { items = items.Where(type.IsInstanceOfType); return this; }
        public FilteredElementCollector OfCategory(BuiltInCategory c) { return WherePasses(new ElementCategoryFilter(c)); }
        public FilteredElementCollector WhereElementIsNotElementType() { items = items.Where(e => !(e is ElementType)); return this; }
        public FilteredElementCollector WherePasses(ElementFilter f) { items = items.Where(f.Passes); return this; }
        public IList<Element> ToElements() => items.ToList();
        public Element FirstElement() => items.FirstOrDefault();
        public IEnumerator<Element> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public abstract class ElementFilter
    {
        internal abstract bool Passes(Element e);
    }

    public class ElementCategoryFilter : ElementFilter
    {
        readonly BuiltInCategory category;
        public ElementCategoryFilter(BuiltInCategory c) { category = c; }
        internal override bool Passes(Element e) => e.Category != null && e.Category.Id.Value == (long)category;
    }

    public class LogicalOrFilter : ElementFilter
    {
        readonly IList<ElementFilter> filters;
        public LogicalOrFilter(IList<ElementFilter> filters) { this.filters = filters; }
        internal override bool Passes(Element e) => filters.Any(f => f.Passes(e));
    }

    public class LogicalAndFilter : ElementFilter
    {
        readonly ElementFilter a, b;
        public LogicalAndFilter(ElementFilter a, ElementFilter b) { this.a = a; this.b = b; }
        internal override bool Passes(Element e) => a.Passes(e) && b.Passes(e);
    }

    public class BoundingBoxIntersectsFilter : ElementFilter
    {
        readonly Outline outline;
        public BoundingBoxIntersectsFilter(Outline o) { outline = o; }
        internal override bool Passes(Element e) { var b = e.get_BoundingBox(null); return b != null && outline.Intersects(b); }
    }

    /// <summary>Each join is a pair: the first element cuts the second.</summary>
    public static class JoinGeometryUtils
    {
        static Element[] Find(Document doc, Element a, Element b) =>
            doc.Joins.FirstOrDefault(j => (j[0] == a && j[1] == b) || (j[0] == b && j[1] == a));

        public static bool AreElementsJoined(Document doc, Element a, Element b) => Find(doc, a, b) != null;

        public static void JoinGeometry(Document doc, Element a, Element b)
        {
            Solid sa = a.GetSolid(), sb = b.GetSolid();
            if (sa == null || sb == null || sa.Intersect(sb).Volume <= 0) throw new ArgumentException("The elements do not intersect.");
            var pair = new[] { a, b };
            doc.Changed(() => doc.Joins.Remove(pair));
            doc.Joins.Add(pair);
        }

        public static bool IsCuttingElementInJoin(Document doc, Element a, Element b)
        {
            var j = Find(doc, a, b) ?? throw new ArgumentException("The elements are not joined.");
            return j[0] == a;
        }

        public static void SwitchJoinOrder(Document doc, Element a, Element b)
        {
            var j = Find(doc, a, b) ?? throw new ArgumentException("The elements are not joined.");
            Action swap = () => { var t = j[0]; j[0] = j[1]; j[1] = t; };
            doc.Changed(swap);
            swap();
        }
    }
}
