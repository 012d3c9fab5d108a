// A plain stand-in for ETABS's API (ETABSv1), written for this project: the model (grids, stories, materials, sections,
// frames, areas, loads, combinations) held in memory, with the members the plug-in calls. Each call returns 0 when done
// and 1 when ETABS would refuse it (unknown name, wrong counts).
using System;
using System.Collections.Generic;
using System.Linq;

namespace ETABSv1
{
    public enum eMatType { Steel = 1, Concrete = 2 }
    public enum eSlabType { Slab }
    public enum eWallPropType { Specified }
    public enum eShellType { ShellThin }
    public enum eLoadPatternType { Dead, SuperDead, Live, Wind }
    public enum eCNameType { LoadCase, LoadCombo }
    public enum eItemType { Objects, Group, SelectedObjects }

    public class cSapModel
    {
        public eUnits PresentUnits { get; private set; }
        public cDatabaseTables DatabaseTables { get; } = new cDatabaseTables();
        public cStory Story { get; } = new cStory();
        public cPropMaterial PropMaterial { get; } = new cPropMaterial();
        public cPropFrame PropFrame { get; }
        public cPropArea PropArea { get; }
        public cFrameObj FrameObj { get; }
        public cAreaObj AreaObj { get; }
        public cLoadPatterns LoadPatterns { get; } = new cLoadPatterns();
        public cRespCombo RespCombo { get; }
        public cView View { get; } = new cView();
        public cSapModel()
        {
            PropFrame = new cPropFrame(PropMaterial);
            PropArea = new cPropArea(PropMaterial);
            FrameObj = new cFrameObj(PropFrame, LoadPatterns);
            AreaObj = new cAreaObj(PropArea);
            RespCombo = new cRespCombo(LoadPatterns);
        }
        public int SetPresentUnits(eUnits units) { PresentUnits = units; return 0; }
    }

    /// <summary>Interactive database tables: a table is read for editing, set, and takes effect when applied.</summary>
    public class cDatabaseTables
    {
        public class Table
        {
            public int Version = 1;
            public string[] Fields;
            public List<string[]> Records = new List<string[]>();
        }
        /// <summary>The tables the plug-in edits, with their fields in record order.</summary>
        public Dictionary<string, Table> Tables { get; } = new Dictionary<string, Table>
        {
            ["Grid Definitions - Grid Lines"] = new Table { Fields = new[] { "Name", "LineType", "ID", "Ordinate", "Angle", "X1", "Y1", "X2", "Y2", "BubbleLoc", "Visible" } }
        };
        readonly Dictionary<string, List<string[]>> edited = new Dictionary<string, List<string[]>>();

        public int GetTableForEditingArray(string tableKey, string groupName, ref int tableVersion, ref string[] fieldsKeysIncluded, ref int numberRecords, ref string[] tableData)
        {
            if (!Tables.TryGetValue(tableKey, out var t)) return 1;
            tableVersion = t.Version;
            fieldsKeysIncluded = (string[])t.Fields.Clone();
            numberRecords = t.Records.Count;
            tableData = t.Records.SelectMany(r => r).ToArray();
            return 0;
        }

        public int SetTableForEditingArray(string tableKey, ref int tableVersion, ref string[] fieldsKeysIncluded, int numberRecords, ref string[] tableData)
        {
            if (!Tables.TryGetValue(tableKey, out var t) || tableVersion != t.Version || fieldsKeysIncluded == null) return 1;
            int n = fieldsKeysIncluded.Length;
            if (n == 0 || tableData == null || tableData.Length != numberRecords * n) return 1;
            var idx = fieldsKeysIncluded.Select(f => Array.IndexOf(t.Fields, f)).ToArray();
            if (idx.Any(i => i < 0)) return 1;
            var rows = new List<string[]>();
            for (int r = 0; r < numberRecords; r++)
            {
                var row = new string[t.Fields.Length];
                for (int c = 0; c < n; c++) row[idx[c]] = tableData[r * n + c];
                rows.Add(row);
            }
            edited[tableKey] = rows;
            return 0;
        }

        public int ApplyEditedTables(bool fillImportLog, ref int numFatalErrors, ref int numErrorMsgs, ref int numWarnMsgs, ref int numInfoMsgs, ref string importLog)
        {
            numFatalErrors = numErrorMsgs = numWarnMsgs = 0;
            numInfoMsgs = edited.Count;
            var log = new List<string>();
            foreach (var e in edited)
            {
                Tables[e.Key].Records = e.Value;
                Tables[e.Key].Version++;
                log.Add(e.Key + ": " + e.Value.Count + " records");
            }
            edited.Clear();
            importLog = fillImportLog ? string.Join(Environment.NewLine, log) : "";
            return 0;
        }
    }

    public class cStory
    {
        public class StoryData { public string Name; public double Height, Elevation; }
        public double BaseElevation { get; private set; }
        public List<StoryData> Stories { get; } = new List<StoryData>();

        /// <summary>Stories bottom to top; each elevation sums the heights below it.</summary>
        public int SetStories_2(double baseElevation, int numberStories, ref string[] storyNames, ref double[] storyHeights, ref bool[] isMasterStory, ref string[] similarToStory, ref bool[] spliceAbove, ref double[] spliceHeight, ref int[] color)
        {
            if (numberStories < 1 || storyNames == null || storyHeights == null || storyNames.Length < numberStories || storyHeights.Length < numberStories) return 1;
            if (storyNames.Take(numberStories).Distinct().Count() < numberStories) return 1;
            Stories.Clear();
            BaseElevation = baseElevation;
            double z = baseElevation;
            for (int i = 0; i < numberStories; i++)
            {
                z += storyHeights[i];
                Stories.Add(new StoryData { Name = storyNames[i], Height = storyHeights[i], Elevation = z });
            }
            return 0;
        }
    }

    public class cPropMaterial
    {
        public class Material { public string Name; public eMatType Type; public double WeightPerVolume, E, U, A; }
        public Dictionary<string, Material> Materials { get; } = new Dictionary<string, Material>();

        /// <summary>Adds a material under userName, or under a name made from its type; the name is handed back.</summary>
        public int AddMaterial(ref string name, eMatType matType, string region, string standard, string grade, string userName = "")
        {
            name = string.IsNullOrEmpty(userName) ? matType + (Materials.Count + 1).ToString() : userName;
            if (Materials.ContainsKey(name)) return 1;
            Materials[name] = new Material { Name = name, Type = matType };
            return 0;
        }
        public int ChangeName(string name, string newName)
        {
            if (!Materials.TryGetValue(name, out var m) || string.IsNullOrEmpty(newName)) return 1;
            if (newName == name) return 0;
            if (Materials.ContainsKey(newName)) return 1;
            Materials.Remove(name);
            m.Name = newName;
            Materials[newName] = m;
            return 0;
        }
        /// <summary>myOption 1: value is the weight per volume.</summary>
        public int SetWeightAndMass(string name, int myOption, double value, double temp = 0)
        {
            if (!Materials.TryGetValue(name, out var m) || myOption != 1) return 1;
            m.WeightPerVolume = value;
            return 0;
        }
        public int SetMPIsotropic(string name, double e, double u, double a, double temp = 0)
        {
            if (!Materials.TryGetValue(name, out var m)) return 1;
            m.E = e; m.U = u; m.A = a;
            return 0;
        }
    }

    public class cPropFrame
    {
        public class Section { public string Name, Material; public double Depth, Width; }
        readonly cPropMaterial materials;
        internal cPropFrame(cPropMaterial materials) { this.materials = materials; }
        public Dictionary<string, Section> Sections { get; } = new Dictionary<string, Section>();

        /// <summary>A rectangle of depth t3 and width t2; setting a name again replaces it.</summary>
        public int SetRectangle(string name, string matProp, double t3, double t2, int color = -1, string notes = "", string guid = "")
        {
            if (string.IsNullOrEmpty(name) || !materials.Materials.ContainsKey(matProp) || t3 <= 0 || t2 <= 0) return 1;
            Sections[name] = new Section { Name = name, Material = matProp, Depth = t3, Width = t2 };
            return 0;
        }
    }

    public class cPropArea
    {
        public class Section { public string Name, Material; public bool IsWall; public eShellType ShellType; public double Thickness; }
        readonly cPropMaterial materials;
        internal cPropArea(cPropMaterial materials) { this.materials = materials; }
        public Dictionary<string, Section> Sections { get; } = new Dictionary<string, Section>();

        public int SetSlab(string name, eSlabType slabType, eShellType shellType, string matProp, double thickness, int color = -1, string notes = "", string guid = "")
            => Set(name, false, shellType, matProp, thickness);
        public int SetWall(string name, eWallPropType wallPropType, eShellType shellType, string matProp, double thickness, int color = -1, string notes = "", string guid = "")
            => Set(name, true, shellType, matProp, thickness);
        int Set(string name, bool wall, eShellType shellType, string matProp, double thickness)
        {
            if (string.IsNullOrEmpty(name) || !materials.Materials.ContainsKey(matProp) || thickness <= 0) return 1;
            Sections[name] = new Section { Name = name, Material = matProp, IsWall = wall, ShellType = shellType, Thickness = thickness };
            return 0;
        }
    }

    public class cFrameObj
    {
        public class Frame { public string Name, Section; public double Xi, Yi, Zi, Xj, Yj, Zj; }
        public class DistributedLoad { public string Frame, LoadPattern; public int MyType, Dir; public double Dist1, Dist2, Val1, Val2; public bool RelDist; }
        readonly cPropFrame sections; readonly cLoadPatterns patterns;
        internal cFrameObj(cPropFrame sections, cLoadPatterns patterns) { this.sections = sections; this.patterns = patterns; }
        public List<Frame> Frames { get; } = new List<Frame>();
        public List<DistributedLoad> Loads { get; } = new List<DistributedLoad>();

        /// <summary>A frame between two points with a defined section ("Default" always is); its name comes back in name.</summary>
        public int AddByCoord(double xi, double yi, double zi, double xj, double yj, double zj, ref string name, string propName = "Default", string userName = "", string cSys = "Global")
        {
            if (propName != "Default" && !sections.Sections.ContainsKey(propName)) return 1;
            if (xi == xj && yi == yj && zi == zj) return 1;
            string n = string.IsNullOrEmpty(userName) ? NextName() : userName;
            if (Frames.Any(f => f.Name == n)) return 1;
            name = n;
            Frames.Add(new Frame { Name = n, Section = propName, Xi = xi, Yi = yi, Zi = zi, Xj = xj, Yj = yj, Zj = zj });
            return 0;
        }
        string NextName()
        {
            int n = Frames.Count + 1;
            while (Frames.Any(f => f.Name == n.ToString())) n++;
            return n.ToString();
        }

        public int SetLoadDistributed(string name, string loadPat, int myType, int dir, double dist1, double dist2, double val1, double val2, string cSys = "Global", bool relDist = true, bool replace = true, eItemType itemType = eItemType.Objects)
        {
            if (!Frames.Any(f => f.Name == name) || !patterns.Patterns.ContainsKey(loadPat)) return 1;
            if (replace) Loads.RemoveAll(l => l.Frame == name && l.LoadPattern == loadPat);
            Loads.Add(new DistributedLoad { Frame = name, LoadPattern = loadPat, MyType = myType, Dir = dir, Dist1 = dist1, Dist2 = dist2, Val1 = val1, Val2 = val2, RelDist = relDist });
            return 0;
        }
    }

    public class cAreaObj
    {
        public class Area { public string Name, Section; public double[] X, Y, Z; }
        readonly cPropArea sections;
        internal cAreaObj(cPropArea sections) { this.sections = sections; }
        public List<Area> Areas { get; } = new List<Area>();

        public int AddByCoord(int numberPoints, ref double[] x, ref double[] y, ref double[] z, ref string name, string propName = "Default", string userName = "", string cSys = "Global")
        {
            if (numberPoints < 3 || x == null || y == null || z == null || x.Length < numberPoints || y.Length < numberPoints || z.Length < numberPoints) return 1;
            if (propName != "Default" && !sections.Sections.ContainsKey(propName)) return 1;
            name = string.IsNullOrEmpty(userName) ? "F" + (Areas.Count + 1) : userName;
            Areas.Add(new Area { Name = name, Section = propName, X = x.Take(numberPoints).ToArray(), Y = y.Take(numberPoints).ToArray(), Z = z.Take(numberPoints).ToArray() });
            return 0;
        }
    }

    public class cLoadPatterns
    {
        public class Pattern { public string Name; public eLoadPatternType Type; public double SelfWTMultiplier; }
        public Dictionary<string, Pattern> Patterns { get; } = new Dictionary<string, Pattern>();
        public int Add(string name, eLoadPatternType myType, double selfWTMultiplier = 0, bool addAnalysisCase = true)
        {
            if (string.IsNullOrEmpty(name) || Patterns.ContainsKey(name)) return 1;
            Patterns[name] = new Pattern { Name = name, Type = myType, SelfWTMultiplier = selfWTMultiplier };
            return 0;
        }
    }

    public class cRespCombo
    {
        public class Combo { public string Name; public int ComboType; public List<(eCNameType type, string name, double sf)> Cases = new List<(eCNameType, string, double)>(); }
        readonly cLoadPatterns patterns;
        internal cRespCombo(cLoadPatterns patterns) { this.patterns = patterns; }
        public Dictionary<string, Combo> Combos { get; } = new Dictionary<string, Combo>();

        public int Add(string name, int comboType)
        {
            if (string.IsNullOrEmpty(name) || Combos.ContainsKey(name)) return 1;
            Combos[name] = new Combo { Name = name, ComboType = comboType };
            return 0;
        }
        /// <summary>Adds a load case (a load pattern's own case) or another combination to a combination, or sets its factor again.</summary>
        public int SetCaseList(string name, eCNameType cNameType, string cName, double sf)
        {
            if (!Combos.TryGetValue(name, out var c)) return 1;
            if (cNameType == eCNameType.LoadCase ? !patterns.Patterns.ContainsKey(cName) : !Combos.ContainsKey(cName)) return 1;
            c.Cases.RemoveAll(x => x.type == cNameType && x.name == cName);
            c.Cases.Add((cNameType, cName, sf));
            return 0;
        }
    }

    public class cView
    {
        public int Refreshes { get; private set; }
        public int RefreshView(int window = 0, bool zoom = true) { Refreshes++; return 0; }
    }
}
