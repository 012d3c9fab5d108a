// A plain stand-in for Revit's API (levels, grids, views, families and types, family instances, floors,
// walls, element creation), written for this project: only the members lanroRia calls. Each element
// builds its solid from its type and parameters, so a changed offset or height moves it. Not the maker's code.
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB.Structure;

namespace Autodesk.Revit.DB.Structure
{
    public enum StructuralType { Beam, Column, Footing }
}

namespace Autodesk.Revit.DB
{
    public class Level : Element
    {
        public double Elevation { get; private set; }
        internal override bool SameKind(Element other) => other is Level;

        public static Level Create(Document doc, double elevation)
        {
            var level = new Level { Elevation = elevation, Category = Category.Of(BuiltInCategory.OST_Levels) };
            level.Name = level.FreeName(doc, i => "Level " + i);
            return doc.Add(level);
        }
    }

    public class Grid : Element
    {
        internal Curve Curve;
        internal override bool SameKind(Element other) => other is Grid;

        public static Grid Create(Document doc, Line line)
        {
            var grid = new Grid { Curve = line, Category = Category.Of(BuiltInCategory.OST_Grids) };
            grid.Name = grid.FreeName(doc, i => i.ToString());
            return doc.Add(grid);
        }
    }

    public enum ViewFamily { StructuralPlan }

    public class View : Element
    {
        internal override bool SameKind(Element other) => other is View;
    }

    public class ViewPlan : View
    {
        public static ViewPlan Create(Document doc, ElementId viewFamilyTypeId, ElementId levelId)
        {
            var level = (Level)doc.GetElement(levelId);
            var view = new ViewPlan { LevelId = levelId, Category = Category.Of(BuiltInCategory.OST_Views) };
            view.Name = view.FreeName(doc, i => i == 1 ? level.Name : level.Name + " (" + i + ")");
            return doc.Add(view);
        }
    }

    public class ElementType : Element
    {
        internal override bool SameKind(Element other) => other.GetType() == GetType() && other.Category == Category;
        internal virtual void Duplicated() { }

        /// <summary>Copies the type and its parameters under a new name, unique in its class and category.</summary>
        public ElementType Duplicate(string name)
        {
            var copy = (ElementType)MemberwiseClone();
            copy.Parameters = Parameters.Select(p => new Parameter(copy, p.Name, p.BuiltIn, p.Value, p.IsReadOnly)).ToList();
            copy.Name = name;
            copy.Document = null;
            copy.Duplicated();
            return Document.Add(copy);
        }
    }

    public class ViewFamilyType : ElementType
    {
        public ViewFamily ViewFamily { get; internal set; }
    }

    public class Family : Element
    {
        public ISet<ElementId> GetFamilySymbolIds() => new HashSet<ElementId>(
            new FilteredElementCollector(Document).OfClass(typeof(FamilySymbol)).Cast<FamilySymbol>().Where(s => s.Family == this).Select(s => s.Id));
    }

    public class FamilySymbol : ElementType
    {
        public Family Family { get; internal set; }
        public bool IsActive { get; internal set; }
        internal override void Duplicated() { IsActive = false; }

        public void Activate()
        {
            Document.Changed(() => IsActive = false);
            IsActive = true;
        }

        internal double Size(string name) => LookupParameter(name)?.AsDouble() ?? 0;
    }

    public class FamilyInstance : Element
    {
        internal readonly FamilySymbol Symbol;
        internal readonly StructuralType Kind;
        readonly XYZ point;

        internal FamilyInstance(FamilySymbol symbol, Level level, StructuralType kind, XYZ point, Curve curve)
        {
            if (!symbol.IsActive) throw new InvalidOperationException("The symbol is not active.");
            Symbol = symbol; Kind = kind; this.point = point;
            Category = symbol.Category; LevelId = level.Id;
            if (curve != null) Location = new LocationCurve(curve);
            if (kind == StructuralType.Beam) Add(BuiltInParameter.INSTANCE_REFERENCE_LEVEL_PARAM, level.Id);
            else Add(kind == StructuralType.Column ? BuiltInParameter.FAMILY_BASE_LEVEL_PARAM : BuiltInParameter.FAMILY_LEVEL_PARAM, level.Id);
            if (kind != StructuralType.Beam) Add(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM, 0.0);
            if (kind == StructuralType.Column)
            {
                Add(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM, level.Id);
                Add(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM, 0.0);
            }
        }

        public override string Name => Symbol.Name;

        internal override Solid GetSolid()
        {
            switch (Kind)
            {
                case StructuralType.Column:
                    return Solid.Rect(point, Symbol.Size("b"), Symbol.Size("h"),
                        Elevation(BuiltInParameter.FAMILY_BASE_LEVEL_PARAM) + Num(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM),
                        Elevation(BuiltInParameter.FAMILY_TOP_LEVEL_PARAM) + Num(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM));
                case StructuralType.Beam:
                    // The location line runs along the top of the beam.
                    Curve c = ((LocationCurve)Location).Curve;
                    return Solid.Band(c.Start, c.End, Symbol.Size("b"), c.Start.Z - Symbol.Size("h"), c.Start.Z);
                case StructuralType.Footing:
                    double top = Elevation(BuiltInParameter.FAMILY_LEVEL_PARAM) + Num(BuiltInParameter.FAMILY_BASE_LEVEL_OFFSET_PARAM);
                    return Solid.Rect(point, Symbol.Size("Width"), Symbol.Size("Length"), top - Symbol.Size("Foundation Thickness"), top);
            }
            return null;
        }
    }

    public class CompoundStructure
    {
        internal List<double> Widths = new List<double>();
        internal int Core;
        public int GetFirstCoreLayerIndex() => Core;
        public void SetLayerWidth(int index, double width) { Widths[index] = width; }
    }

    public class FloorType : ElementType
    {
        internal CompoundStructure Structure;
        public bool IsFoundationSlab { get; internal set; }

        public CompoundStructure GetCompoundStructure() =>
            Structure == null ? null : new CompoundStructure { Widths = Structure.Widths.ToList(), Core = Structure.Core };

        public void SetCompoundStructure(CompoundStructure cs)
        {
            var old = Structure;
            Document.Changed(() => Structure = old);
            Structure = cs;
        }
    }

    public class Floor : Element
    {
        FloorType type;
        List<XYZ> plan;

        /// <summary>The floor's top lies at its level plus the height offset; it is as thick as its type.</summary>
        public static Floor Create(Document doc, IList<CurveLoop> loops, ElementId floorTypeId, ElementId levelId)
        {
            var type = (FloorType)doc.GetElement(floorTypeId);
            var floor = new Floor
            {
                type = type, plan = loops[0].Select(c => c.Start).ToList(), LevelId = levelId,
                Category = Category.Of(type.IsFoundationSlab ? BuiltInCategory.OST_StructuralFoundation : BuiltInCategory.OST_Floors)
            };
            floor.Add(BuiltInParameter.LEVEL_PARAM, levelId);
            floor.Add(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM, 0.0);
            return doc.Add(floor);
        }

        public override string Name => type.Name;

        internal override Solid GetSolid()
        {
            double top = Elevation(BuiltInParameter.LEVEL_PARAM) + Num(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM);
            return new Solid(plan, top - (type.Structure?.Widths.Sum() ?? 0), top);
        }
    }

    public class WallType : ElementType
    {
        internal double Thickness;
    }

    public class Wall : Element
    {
        WallType type;
        double baseOffset;

        public static Wall Create(Document doc, Curve curve, ElementId wallTypeId, ElementId levelId, double height, double offset, bool flip, bool structural)
        {
            var wall = new Wall
            {
                type = (WallType)doc.GetElement(wallTypeId), baseOffset = offset, LevelId = levelId,
                Location = new LocationCurve(curve), Category = Category.Of(BuiltInCategory.OST_Walls)
            };
            wall.Add(BuiltInParameter.WALL_BASE_CONSTRAINT, levelId);
            wall.Add(BuiltInParameter.WALL_USER_HEIGHT_PARAM, height);
            return doc.Add(wall);
        }

        public override string Name => type.Name;
        public double Width => type.Thickness;

        /// <summary>Nothing here places doors, windows or openings in a wall, so a wall hosts none.</summary>
        public IList<ElementId> FindInserts(bool addRectOpenings, bool includeShadows, bool includeEmbeddedWalls, bool includeSharedEmbeddedInserts) => new List<ElementId>();

        internal override Solid GetSolid()
        {
            Curve c = ((LocationCurve)Location).Curve;
            double bottom = Elevation(BuiltInParameter.WALL_BASE_CONSTRAINT) + baseOffset;
            return Solid.Band(c.Start, c.End, Width, bottom, bottom + Num(BuiltInParameter.WALL_USER_HEIGHT_PARAM));
        }
    }
}

namespace Autodesk.Revit.Creation
{
    using Autodesk.Revit.DB;

    public class Document
    {
        readonly DB.Document doc;
        internal Document(DB.Document doc) { this.doc = doc; }

        public FamilyInstance NewFamilyInstance(XYZ location, FamilySymbol symbol, Level level, StructuralType structuralType) =>
            doc.Add(new FamilyInstance(symbol, level, structuralType, location, null));

        public FamilyInstance NewFamilyInstance(Curve curve, FamilySymbol symbol, Level level, StructuralType structuralType) =>
            doc.Add(new FamilyInstance(symbol, level, structuralType, null, curve));
    }
}
