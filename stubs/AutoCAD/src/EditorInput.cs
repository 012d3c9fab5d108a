// A plain stand-in for AutoCAD's .NET API (EditorInput), written for this project: the Editor answers
// its prompts from the host's answer lines (see AcStandIn.Host), selections and filters work on the
// in-memory drawing, jigs take their points from the answers. No screen.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using AcStandIn;

namespace Autodesk.AutoCAD.EditorInput
{
    public enum PromptStatus { OK = 5100, None = 5000, Error = -5001, Keyword = -5005, Cancel = -5002, Modeless = 5027, Other = 5028 }

    public partial class Keyword
    {
        public Keyword(string globalName, string localName, string displayName) { GlobalName = globalName; LocalName = localName ?? globalName; DisplayName = displayName ?? LocalName; }
        public string GlobalName { get; set; }
        public string LocalName { get; set; }
        public string DisplayName { get; set; }
        public bool Enabled { get; set; } = true;
        public bool Visible { get; set; } = true;
        public bool IsReadOnly => false;
    }

    public partial class KeywordCollection : IEnumerable<Keyword>, IEnumerable
    {
        private readonly List<Keyword> list = new List<Keyword>();
        public void Add(string globalName) => Add(globalName, globalName, globalName, true, true);
        public void Add(string globalName, string localName) => Add(globalName, localName, localName, true, true);
        public void Add(string globalName, string localName, string displayName) => Add(globalName, localName, displayName, true, true);
        public void Add(string globalName, string localName, string displayName, bool visible, bool enabled) => list.Add(new Keyword(globalName, localName, displayName) { Visible = visible, Enabled = enabled });
        public void Clear() => list.Clear();
        public int Count => list.Count;
        public Keyword this[int i] => list[i];
        public string Default { get; set; }
        public string GetDisplayString(bool showNoDefault) => "[" + string.Join("/", list.Where(k => k.Visible).Select(k => k.DisplayName)) + "]";
        public IEnumerator<Keyword> GetEnumerator() => list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => list.GetEnumerator();
        /// <summary>The global name of the keyword an answer names (whole word or a unique start), or null.</summary>
        internal string Match(string answer)
        {
            if (string.IsNullOrEmpty(answer)) return null;
            var k = list.FirstOrDefault(x => string.Equals(x.GlobalName, answer, StringComparison.OrdinalIgnoreCase) || string.Equals(x.LocalName, answer, StringComparison.OrdinalIgnoreCase) || string.Equals(x.DisplayName, answer, StringComparison.OrdinalIgnoreCase));
            if (k == null) { var m = list.Where(x => x.LocalName.StartsWith(answer, StringComparison.OrdinalIgnoreCase)).ToList(); if (m.Count == 1) k = m[0]; }
            return k?.GlobalName;
        }
    }

    public abstract partial class PromptOptions
    {
        protected PromptOptions() { }
        protected PromptOptions(string message) { Message = message; }
        protected PromptOptions(string messageAndKeywords, string globalKeywords) { SetMessageAndKeywords(messageAndKeywords, globalKeywords); }
        public string Message { get; set; } = "";
        public KeywordCollection Keywords { get; } = new KeywordCollection();
        public bool AppendKeywordsToMessage { get; set; } = true;
        public bool IsReadOnly => false;
        public void SetMessageAndKeywords(string messageAndKeywords, string globalKeywords)
        {
            Message = messageAndKeywords;
            Keywords.Clear();
            var open = messageAndKeywords.IndexOf('['); var close = messageAndKeywords.IndexOf(']');
            var locals = open >= 0 && close > open ? messageAndKeywords.Substring(open + 1, close - open - 1).Split('/') : new string[0];
            var globals = (globalKeywords ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            for (int i = 0; i < globals.Length; i++) Keywords.Add(globals[i], i < locals.Length ? locals[i] : globals[i], i < locals.Length ? locals[i] : globals[i]);
        }
        internal string Text => Message + (AppendKeywordsToMessage && Keywords.Count > 0 && !Message.Contains("[") ? " " + Keywords.GetDisplayString(true) : "");
    }

    public abstract partial class PromptEditorOptions : PromptOptions
    {
        protected PromptEditorOptions() { }
        protected PromptEditorOptions(string message) : base(message) { }
        protected PromptEditorOptions(string m, string k) : base(m, k) { }
        public bool AllowNone { get; set; }
    }

    public partial class PromptPointOptions : PromptEditorOptions
    {
        public PromptPointOptions(string message) : base(message) { }
        public PromptPointOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords, globalKeywords) { }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
        public bool AllowArbitraryInput { get; set; }
    }
    public partial class PromptCornerOptions : PromptEditorOptions
    {
        public PromptCornerOptions(string message, Point3d basePoint) : base(message) { BasePoint = basePoint; }
        public Point3d BasePoint { get; set; }
    }
    public partial class PromptNumericalOptions : PromptEditorOptions
    {
        public PromptNumericalOptions(string message) : base(message) { }
        public PromptNumericalOptions(string m, string k) : base(m, k) { }
        public bool AllowZero { get; set; } = true;
        public bool AllowNegative { get; set; } = true;
        public bool AllowArbitraryInput { get; set; }
        public bool UseDefaultValue { get; set; }
    }
    public partial class PromptDoubleOptions : PromptNumericalOptions
    {
        public PromptDoubleOptions(string message) : base(message) { }
        public PromptDoubleOptions(string m, string k) : base(m, k) { }
        public double DefaultValue { get; set; }
    }
    public partial class PromptDistanceOptions : PromptDoubleOptions
    {
        public PromptDistanceOptions(string message) : base(message) { }
        public PromptDistanceOptions(string m, string k) : base(m, k) { }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
    }
    public partial class PromptAngleOptions : PromptDoubleOptions
    {
        public PromptAngleOptions(string message) : base(message) { }
        public PromptAngleOptions(string m, string k) : base(m, k) { }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
    }
    public partial class PromptIntegerOptions : PromptNumericalOptions
    {
        public PromptIntegerOptions(string message) : base(message) { }
        public PromptIntegerOptions(string m, string k) : base(m, k) { }
        public PromptIntegerOptions(string m, string k, int lower, int upper) : base(m, k) { LowerLimit = lower; UpperLimit = upper; }
        public int DefaultValue { get; set; }
        public int LowerLimit { get; set; } = int.MinValue;
        public int UpperLimit { get; set; } = int.MaxValue;
    }
    public partial class PromptStringOptions : PromptEditorOptions
    {
        public PromptStringOptions(string message) : base(message) { }
        public bool AllowSpaces { get; set; }
        public string DefaultValue { get; set; } = "";
        public bool UseDefaultValue { get; set; }
    }
    public partial class PromptKeywordOptions : PromptEditorOptions
    {
        public PromptKeywordOptions(string message) : base(message) { }
        public PromptKeywordOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords, globalKeywords) { }
        public bool AllowArbitraryInput { get; set; }
    }
    public partial class PromptEntityOptions : PromptEditorOptions
    {
        internal readonly List<Tuple<Type, bool>> allowed = new List<Tuple<Type, bool>>();
        internal string reject = "";
        public PromptEntityOptions(string message) : base(message) { }
        public PromptEntityOptions(string m, string k) : base(m, k) { }
        public bool AllowObjectOnLockedLayer { get; set; }
        public void SetRejectMessage(string message) { reject = message; }
        public void AddAllowedClass(Type t, bool exactMatch) { allowed.Add(Tuple.Create(t, exactMatch)); }
        internal bool Allows(Entity e) => allowed.Count == 0 || allowed.Any(a => a.Item2 ? e.GetType() == a.Item1 : a.Item1.IsInstanceOfType(e));
    }
    public partial class PromptNestedEntityOptions : PromptEditorOptions
    {
        public PromptNestedEntityOptions(string message) : base(message) { }
    }
    public partial class PromptSelectionOptions : PromptOptions
    {
        public string MessageForAdding { get; set; } = "";
        public string MessageForRemoval { get; set; } = "";
        public bool SingleOnly { get; set; }
        public bool AllowDuplicates { get; set; }
        public bool RejectObjectsOnLockedLayers { get; set; }
        public bool AllowSubSelections { get; set; }
        public event SelectionTextInputEventHandler KeywordInput;
        internal bool RaiseKeyword(string kw) { if (KeywordInput == null) return false; KeywordInput(this, new SelectionTextInputEventArgs(kw)); return true; }
    }
    public delegate void SelectionTextInputEventHandler(object sender, SelectionTextInputEventArgs e);
    public partial class SelectionTextInputEventArgs : EventArgs
    {
        internal SelectionTextInputEventArgs(string input) { Input = input; }
        public string Input { get; }
    }
    public partial class PromptOpenFileOptions : PromptOptions
    {
        public PromptOpenFileOptions(string message) : base(message) { }
        public string Filter { get; set; }
        public string InitialDirectory { get; set; }
        public string InitialFileName { get; set; }
        public bool TransferRemoteFiles { get; set; }
    }
    public partial class PromptSaveFileOptions : PromptOpenFileOptions
    {
        public PromptSaveFileOptions(string message) : base(message) { }
    }

    public partial class PromptResult
    {
        internal PromptResult(PromptStatus s, string str) { Status = s; StringResult = str ?? ""; }
        public PromptStatus Status { get; internal set; }
        public string StringResult { get; internal set; }
        public override string ToString() => "(" + Status + "," + StringResult + ")";
    }
    public partial class PromptPointResult : PromptResult
    {
        internal PromptPointResult(PromptStatus s, Point3d v, string str = "") : base(s, str) { Value = v; }
        public Point3d Value { get; internal set; }
    }
    public partial class PromptDoubleResult : PromptResult
    {
        internal PromptDoubleResult(PromptStatus s, double v, string str = "") : base(s, str) { Value = v; }
        public double Value { get; internal set; }
    }
    public partial class PromptIntegerResult : PromptResult
    {
        internal PromptIntegerResult(PromptStatus s, int v, string str = "") : base(s, str) { Value = v; }
        public int Value { get; internal set; }
    }
    public partial class PromptEntityResult : PromptResult
    {
        internal PromptEntityResult(PromptStatus s, ObjectId id, Point3d p, string str = "") : base(s, str) { ObjectId = id; PickedPoint = p; }
        public ObjectId ObjectId { get; }
        public Point3d PickedPoint { get; }
    }
    public partial class PromptNestedEntityResult : PromptEntityResult
    {
        internal PromptNestedEntityResult(PromptStatus s, ObjectId id, Point3d p, ObjectId[] containers, Matrix3d xf, string str = "") : base(s, id, p, str) { this.containers = containers; Transform = xf; }
        private readonly ObjectId[] containers;
        public ObjectId[] GetContainers() => containers;
        public Matrix3d Transform { get; }
    }
    public partial class PromptSelectionResult : PromptResult
    {
        internal PromptSelectionResult(PromptStatus s, SelectionSet v) : base(s, "") { Value = v; }
        public SelectionSet Value { get; }
    }
    public partial class PromptFileNameResult : PromptResult
    {
        internal PromptFileNameResult(PromptStatus s, string v) : base(s, v) { }
        public bool ReadOnly => false;
    }

    public enum SelectionMethod { NonGraphical = 0, PickPoint = 1, Window = 2, Crossing = 3, Fence = 4, Unavailable = -1 }

    public partial class SelectedObject
    {
        public SelectedObject(ObjectId id, SelectionMethod m, long gsMarker) { ObjectId = id; SelectionMethod = m; GraphicsSystemMarker = gsMarker; }
        public ObjectId ObjectId { get; }
        public SelectionMethod SelectionMethod { get; }
        public long GraphicsSystemMarker { get; }
        public override string ToString() => ObjectId.ToString();
    }

    public partial class SelectionSet : IEnumerable<SelectedObject>, IEnumerable, IDisposable
    {
        internal readonly List<SelectedObject> items = new List<SelectedObject>();
        internal SelectionSet() { }
        internal SelectionSet(IEnumerable<ObjectId> ids, SelectionMethod m) { foreach (var i in ids) items.Add(new SelectedObject(i, m, 0)); }
        public static SelectionSet FromObjectIds(ObjectId[] ids) => new SelectionSet(ids, SelectionMethod.NonGraphical);
        public int Count => items.Count;
        public SelectedObject this[int i] => items[i];
        public ObjectId[] GetObjectIds() => items.Select(i => i.ObjectId).ToArray();
        public IEnumerator<SelectedObject> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
        public void CopyTo(SelectedObject[] a, int i) => items.CopyTo(a, i);
        public void Dispose() { }
    }

    public partial class SelectionFilter
    {
        private readonly TypedValue[] values;
        public SelectionFilter(TypedValue[] value) { values = value ?? new TypedValue[0]; }
        internal bool Matches(Entity e) => FilterMatch.Eval(values, 0, values.Length, e);
    }

    /// <summary>Evaluates selection filter lists: DXF codes 0, 2, 8, 6, 7, 62, 1, -3, 1001 and the -4 operators.</summary>
    internal static partial class FilterMatch
    {
        public static bool Eval(TypedValue[] v, int from, int to, Entity e)
        {
            // an implicit AND over the items; -4 groups nest
            int i = from;
            while (i < to)
            {
                if (!Item(v, ref i, to, e)) return false;
            }
            return true;
        }
        private static bool Item(TypedValue[] v, ref int i, int to, Entity e)
        {
            var tv = v[i];
            if (tv.TypeCode == -4)
            {
                var op = Convert.ToString(tv.Value).Trim().ToLowerInvariant();
                if (op.StartsWith("<") && op.Length > 1 && char.IsLetter(op[1]))
                {
                    var name = op.Substring(1); int depth = 1, j = i + 1; var parts = new List<bool>();
                    while (j < to && depth > 0)
                    {
                        var o = v[j].TypeCode == -4 ? Convert.ToString(v[j].Value).Trim().ToLowerInvariant() : null;
                        if (o != null && o.EndsWith(">") && o.Length > 1 && char.IsLetter(o[0])) { depth--; if (depth == 0) break; }
                        if (depth == 1) { parts.Add(Item(v, ref j, to, e)); continue; }
                        j++;
                    }
                    i = j + 1;
                    switch (name)
                    {
                        case "or": return parts.Any(p => p);
                        case "and": return parts.All(p => p);
                        case "not": return !parts.FirstOrDefault();
                        case "xor": return parts.Count(p => p) == 1;
                        default: return true;
                    }
                }
                // relational operator for the next item
                i++;
                if (i >= to) return true;
                var next = v[i]; i++;
                return Relational(op, Value(next.TypeCode, e), next.Value);
            }
            i++;
            return Code(tv, e);
        }
        private static object Value(int code, Entity e)
        {
            switch (code)
            {
                case 0: return Runtime.DxfNames.Of(e.GetType());
                case 8: return e.Layer;
                case 62: return e.Color.IsByLayer ? 256 : e.Color.IsByBlock ? 0 : (int)e.Color.ColorIndex;
                case 6: return e.Linetype;
                case 2: return (e as BlockReference)?.Name;
                case 1: return (e as DBText)?.TextString ?? (e as MText)?.Contents;
                case 7: return (e as DBText)?.TextStyleName ?? (e as MText)?.TextStyleName;
                case 40: return (e as Circle)?.Radius ?? (e as Arc)?.Radius ?? (e as DBText)?.Height;
                case 70: return e is Polyline p ? (p.Closed ? 1 : 0) : (object)null;
                case 90: return e is Polyline q ? q.NumberOfVertices : (object)null;
                case 410: return "Model";
                case 67: return 0;
                default: return null;
            }
        }
        private static bool Code(TypedValue tv, Entity e)
        {
            // -3 opens the xdata part of a filter: the entity carries xdata (the 1001 items after it name the apps)
            if (tv.TypeCode == -3) return e.XData != null;
            // 1001: one of the entity's xdata apps matches the name, which may be a wildcard or comma list
            if (tv.TypeCode == 1001) return e.XData != null && e.XData.AsArray().Any(x => x.TypeCode == 1001 && Wild.Match(Convert.ToString(x.Value), Convert.ToString(tv.Value)));
            var val = Value(tv.TypeCode, e);
            if (val == null) return tv.TypeCode == 67 || tv.TypeCode == 410 || tv.TypeCode == 100;
            if (val is string s) return Wild.Match(s, Convert.ToString(tv.Value));
            try { return Convert.ToDouble(val) == Convert.ToDouble(tv.Value); } catch { return false; }
        }
        private static bool Relational(string op, object a, object b)
        {
            if (a == null) return false;
            if (op == "*") return true;
            double x, y;
            try { x = Convert.ToDouble(a); y = Convert.ToDouble(b); } catch { return false; }
            switch (op)
            {
                case "=": return x == y;
                case "!=": case "/=": case "<>": return x != y;
                case "<": return x < y;
                case "<=": return x <= y;
                case ">": return x > y;
                case ">=": return x >= y;
                default: return true;
            }
        }
    }

    /// <summary>AutoCAD-style wildcards: * ? # @ . ~ [..] and comma lists, case-insensitive.</summary>
    internal static partial class Wild
    {
        public static bool Match(string s, string pattern)
        {
            if (pattern == null) return s == null;
            foreach (var alt in pattern.Split(','))
            {
                var p = alt; bool neg = p.StartsWith("~"); if (neg) p = p.Substring(1);
                var rx = "^" + string.Concat(p.Select(ch => ch == '*' ? ".*" : ch == '?' ? "." : ch == '#' ? "[0-9]" : ch == '@' ? "[A-Za-z]" : ch == '`' ? "" : System.Text.RegularExpressions.Regex.Escape(ch.ToString()))) + "$";
                var m = System.Text.RegularExpressions.Regex.IsMatch(s ?? "", rx, System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                if (m != neg) return true;
            }
            return false;
        }
    }

    // ---------- jigs ----------

    public enum SamplerStatus { OK = 0, NoChange = 1, Cancel = 2 }
    [Flags]
    public enum UserInputControls
    {
        Accept3dCoordinates = 128, NoNegativeResponseAccepted = 64, NoZeroResponseAccepted = 32, NullResponseAccepted = 2, UseBasePointElevation = 16384
    }
    public enum CursorType { Crosshair = 1, RectangularCursor = 2, RubberBand = 3, Invisible = 10 }

    public abstract partial class JigPromptOptions : PromptOptions
    {
        protected JigPromptOptions() { }
        protected JigPromptOptions(string message) : base(message) { }
        protected JigPromptOptions(string m, string k) : base(m, k) { }
        public UserInputControls UserInputControls { get; set; }
        public CursorType Cursor { get; set; }
    }
    public abstract partial class JigPromptGeometryOptions : JigPromptOptions
    {
        protected JigPromptGeometryOptions() { }
        protected JigPromptGeometryOptions(string message) : base(message) { }
        protected JigPromptGeometryOptions(string m, string k) : base(m, k) { }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
    }
    public partial class JigPromptPointOptions : JigPromptGeometryOptions
    {
        public JigPromptPointOptions() { }
        public JigPromptPointOptions(string message) : base(message) { }
        public JigPromptPointOptions(string m, string k) : base(m, k) { }
    }
    public partial class JigPromptDistanceOptions : JigPromptGeometryOptions
    {
        public JigPromptDistanceOptions() { }
        public JigPromptDistanceOptions(string message) : base(message) { }
        public JigPromptDistanceOptions(string m, string k) : base(m, k) { }
        public double DefaultValue { get; set; }
    }
    public partial class JigPromptAngleOptions : JigPromptGeometryOptions
    {
        public JigPromptAngleOptions() { }
        public JigPromptAngleOptions(string message) : base(message) { }
        public JigPromptAngleOptions(string m, string k) : base(m, k) { }
        public double DefaultValue { get; set; }
    }

    /// <summary>Each acquisition takes one answer line from the host.</summary>
    public partial class JigPrompts
    {
        internal PromptResult last;
        internal JigPrompts() { }
        public PromptPointResult AcquirePoint(JigPromptPointOptions o)
        {
            var r = Editor.AskPoint(o.Text, o.Keywords, o.UseBasePoint ? o.BasePoint : (Point3d?)null, (o.UserInputControls & UserInputControls.NullResponseAccepted) != 0);
            last = r; return r;
        }
        public PromptPointResult AcquirePoint(string message) => AcquirePoint(new JigPromptPointOptions(message));
        public PromptPointResult AcquirePoint() => AcquirePoint(new JigPromptPointOptions(""));
        public PromptDoubleResult AcquireAngle(JigPromptAngleOptions o)
        {
            var r = Editor.AskNumber(o.Text, o.Keywords, o.UseBasePoint ? o.BasePoint : (Point3d?)null, true, false, (o.UserInputControls & UserInputControls.NullResponseAccepted) != 0);
            last = r; return r;
        }
        public PromptDoubleResult AcquireAngle(string message) => AcquireAngle(new JigPromptAngleOptions(message));
    }

    public abstract partial class Jig
    {
        protected internal abstract SamplerStatus Sampler(JigPrompts prompts);
    }

    public abstract partial class EntityJig : Jig
    {
        protected EntityJig(Entity e) { Entity = e; }
        public Entity Entity { get; }
        protected Entity GetEntity() => Entity;
        protected internal abstract bool Update();
    }

    public abstract partial class DrawJig : Jig
    {
        protected internal abstract bool WorldDraw(WorldDraw draw);
        protected virtual void ViewportDraw(ViewportDraw draw) { }
    }

    public delegate SamplerStatus DragCallback(Point3d current, ref Matrix3d transform);

    public partial class PromptDragOptions : PromptEditorOptions
    {
        public PromptDragOptions(SelectionSet selection, string message, DragCallback callback) : base(message) { Selection = selection; Callback = callback; }
        public SelectionSet Selection { get; }
        public DragCallback Callback { get; }
        public CursorType Cursor { get; set; }
    }
    // ---------- the editor ----------

    public sealed class EditorUserInteraction : IDisposable
    {
        public void End() { }
        public void Dispose() => End();
    }

    public sealed partial class Editor
    {
        internal readonly Document doc;
        internal Editor(Document d) { doc = d; }
        public Document Document => doc;
        public Matrix3d CurrentUserCoordinateSystem { get; set; } = Matrix3d.Identity;
        internal ViewTableRecord view = new ViewTableRecord { CenterPoint = new Point2d(210, 148.5), Height = 297, Width = 420 };
        internal static Point3d lastPoint;
        internal static SelectionSet previous;
        internal SelectionSet implied;

        public void WriteMessage(string message) => Host.Write(message);
        // Lets the user work in the drawing while a modal form or WPF window waits (no screen here: nothing to hide).
        // One parameter of type object, so that calling it from a form loads no WPF assembly (Mono has none).
        public EditorUserInteraction StartUserInteraction(object modalWindow) => new EditorUserInteraction();
        public void WriteMessage(string message, params object[] args) => Host.Write(args == null || args.Length == 0 ? message : string.Format(CultureInfo.CurrentCulture, message, args));

        // --- answers ---
        internal static PromptPointResult AskPoint(string prompt, KeywordCollection kws, Point3d? basePoint, bool allowNone)
        {
            while (true)
            {
                var a = Host.Ask(prompt);
                if (a == null || Host.IsCancel(a)) return new PromptPointResult(PromptStatus.Cancel, lastPoint);
                if (a.Length == 0 || Host.IsEnter(a)) return new PromptPointResult(PromptStatus.None, lastPoint);
                var p = Host.ParsePoint(a, basePoint ?? lastPoint);
                if (p.HasValue) { lastPoint = p.Value; return new PromptPointResult(PromptStatus.OK, p.Value); }
                var k = kws?.Match(a);
                if (k != null) return new PromptPointResult(PromptStatus.Keyword, lastPoint, k);
                Host.Write("\nPoint or option keyword required.");
            }
        }
        internal static PromptDoubleResult AskNumber(string prompt, KeywordCollection kws, Point3d? basePoint, bool angle, bool distance, bool allowNone)
        {
            var a = Host.Ask(prompt);
            if (a == null || Host.IsCancel(a)) return new PromptDoubleResult(PromptStatus.Cancel, 0);
            if (a.Length == 0 || Host.IsEnter(a)) return new PromptDoubleResult(PromptStatus.None, 0);
            if (double.TryParse(a, NumberStyles.Float, CultureInfo.InvariantCulture, out var d))
                return new PromptDoubleResult(PromptStatus.OK, angle ? d * Math.PI / 180 : d);
            var p = Host.ParsePoint(a, basePoint ?? lastPoint);
            if (p.HasValue && (basePoint.HasValue || distance || angle))
            {
                var b = basePoint ?? lastPoint;
                if (!basePoint.HasValue)
                {
                    // a first point typed: the distance or angle runs to a second point
                    var s2 = Host.Ask("Specify second point:");
                    var q = s2 == null || Host.IsCancel(s2) ? null : Host.ParsePoint(s2, p.Value);
                    if (q == null) return new PromptDoubleResult(PromptStatus.Cancel, 0);
                    b = p.Value; p = q;
                }
                lastPoint = p.Value;
                var v = p.Value - b;
                var ang = Math.Atan2(v.Y, v.X); if (ang < 0) ang += 2 * Math.PI;
                return new PromptDoubleResult(PromptStatus.OK, angle ? ang : v.Length);
            }
            var k = kws?.Match(a);
            if (k != null) return new PromptDoubleResult(PromptStatus.Keyword, 0, k);
            return new PromptDoubleResult(PromptStatus.Error, 0, a);
        }
        internal static PromptResult AskString(string prompt, bool allowSpaces)
        {
            var a = Host.Ask(prompt);
            if (a == null || Host.IsCancel(a)) return new PromptResult(PromptStatus.Cancel, "");
            if (Host.IsEnter(a)) a = "";
            if (a.Length > 1 && a.StartsWith("\"") && a.EndsWith("\"")) a = a.Substring(1, a.Length - 2);
            return new PromptResult(PromptStatus.OK, a);
        }

        public PromptPointResult GetPoint(string message) => GetPoint(new PromptPointOptions(message));
        public PromptPointResult GetPoint(PromptPointOptions o) => AskPoint(o.Text, o.Keywords, o.UseBasePoint ? o.BasePoint : (Point3d?)null, o.AllowNone);
        public PromptPointResult GetCorner(string message, Point3d basePoint) => GetCorner(new PromptCornerOptions(message, basePoint));
        public PromptPointResult GetCorner(PromptCornerOptions o) => AskPoint(o.Text, o.Keywords, o.BasePoint, o.AllowNone);
        public PromptDoubleResult GetDistance(string message) => GetDistance(new PromptDistanceOptions(message));
        public PromptDoubleResult GetDistance(PromptDistanceOptions o)
        {
            var r = AskNumber(o.Text, o.Keywords, o.UseBasePoint ? o.BasePoint : (Point3d?)null, false, true, o.AllowNone);
            if (r.Status == PromptStatus.None && o.UseDefaultValue) return new PromptDoubleResult(PromptStatus.OK, o.DefaultValue);
            return Check(r, o);
        }
        public PromptDoubleResult GetAngle(string message) => GetAngle(new PromptAngleOptions(message));
        public PromptDoubleResult GetAngle(PromptAngleOptions o)
        {
            var r = AskNumber(o.Text, o.Keywords, o.UseBasePoint ? o.BasePoint : (Point3d?)null, true, false, o.AllowNone);
            if (r.Status == PromptStatus.None && o.UseDefaultValue) return new PromptDoubleResult(PromptStatus.OK, o.DefaultValue);
            return r;
        }
        public PromptDoubleResult GetDouble(string message) => GetDouble(new PromptDoubleOptions(message));
        public PromptDoubleResult GetDouble(PromptDoubleOptions o)
        {
            var r = AskNumber(o.Text, o.Keywords, null, false, false, o.AllowNone);
            if (r.Status == PromptStatus.None && o.UseDefaultValue) return new PromptDoubleResult(PromptStatus.OK, o.DefaultValue);
            return Check(r, o);
        }
        private static PromptDoubleResult Check(PromptDoubleResult r, PromptNumericalOptions o)
        {
            if (r.Status == PromptStatus.OK && ((!o.AllowZero && r.Value == 0) || (!o.AllowNegative && r.Value < 0)))
            { Host.Write("\nValue not allowed."); return new PromptDoubleResult(PromptStatus.Error, r.Value); }
            return r;
        }
        public PromptIntegerResult GetInteger(string message) => GetInteger(new PromptIntegerOptions(message));
        public PromptIntegerResult GetInteger(PromptIntegerOptions o)
        {
            var a = Host.Ask(o.Text);
            if (a == null || Host.IsCancel(a)) return new PromptIntegerResult(PromptStatus.Cancel, 0);
            if (a.Length == 0 || Host.IsEnter(a)) return o.UseDefaultValue ? new PromptIntegerResult(PromptStatus.OK, o.DefaultValue) : new PromptIntegerResult(PromptStatus.None, 0);
            if (int.TryParse(a, NumberStyles.Integer, CultureInfo.InvariantCulture, out var n))
            {
                if (n < o.LowerLimit || n > o.UpperLimit || (!o.AllowZero && n == 0) || (!o.AllowNegative && n < 0)) { Host.Write("\nValue not allowed."); return new PromptIntegerResult(PromptStatus.Error, n); }
                return new PromptIntegerResult(PromptStatus.OK, n);
            }
            var k = o.Keywords.Match(a);
            return k != null ? new PromptIntegerResult(PromptStatus.Keyword, 0, k) : new PromptIntegerResult(PromptStatus.Error, 0, a);
        }
        public PromptResult GetString(string message) => GetString(new PromptStringOptions(message));
        public PromptResult GetString(PromptStringOptions o)
        {
            var r = AskString(o.Text, o.AllowSpaces);
            if (r.Status == PromptStatus.OK && r.StringResult.Length == 0 && o.UseDefaultValue) r.StringResult = o.DefaultValue ?? "";
            if (r.Status == PromptStatus.OK && !o.AllowSpaces && r.StringResult.Contains(" ")) r.StringResult = r.StringResult.Substring(0, r.StringResult.IndexOf(' '));
            return r;
        }
        public PromptResult GetKeywords(string message, params string[] globalKeywords)
        {
            var o = new PromptKeywordOptions(message); foreach (var k in globalKeywords) o.Keywords.Add(k);
            return GetKeywords(o);
        }
        public PromptResult GetKeywords(PromptKeywordOptions o)
        {
            var a = Host.Ask(o.Text);
            if (a == null || Host.IsCancel(a)) return new PromptResult(PromptStatus.Cancel, "");
            if (a.Length == 0 || Host.IsEnter(a))
                return !string.IsNullOrEmpty(o.Keywords.Default) ? new PromptResult(PromptStatus.OK, o.Keywords.Default) : new PromptResult(PromptStatus.None, "");
            var k = o.Keywords.Match(a);
            if (k != null) return new PromptResult(PromptStatus.OK, k);
            if (o.AllowArbitraryInput) return new PromptResult(PromptStatus.OK, a);
            Host.Write("\nInvalid option keyword.");
            return new PromptResult(PromptStatus.Error, a);
        }
        public PromptEntityResult GetEntity(string message) => GetEntity(new PromptEntityOptions(message));
        public PromptEntityResult GetEntity(PromptEntityOptions o)
        {
            for (int tries = 0; ; tries++)
            {
                var a = Host.Ask(o.Text);
                if (a == null || Host.IsCancel(a)) return new PromptEntityResult(PromptStatus.Cancel, ObjectId.Null, Point3d.Origin);
                if (a.Length == 0 || Host.IsEnter(a)) return new PromptEntityResult(PromptStatus.None, ObjectId.Null, Point3d.Origin);
                var k = o.Keywords.Match(a);
                if (k != null && !a.StartsWith("pick", StringComparison.OrdinalIgnoreCase)) return new PromptEntityResult(PromptStatus.Keyword, ObjectId.Null, Point3d.Origin, k);
                var hit = Host.PickEntity(doc, a);
                if (hit == null) { Host.Write("\n*Invalid selection*"); if (tries > 0) return new PromptEntityResult(PromptStatus.Error, ObjectId.Null, Point3d.Origin); continue; }
                var e = (Entity)hit.Item1.obj;
                if (!o.Allows(e)) { Host.Write(o.reject); continue; }
                if (!o.AllowObjectOnLockedLayer && e.OnLockedLayer()) { Host.Write("\nOn a locked layer."); continue; }
                return new PromptEntityResult(PromptStatus.OK, hit.Item1, hit.Item2);
            }
        }
        public PromptNestedEntityResult GetNestedEntity(string message) => GetNestedEntity(new PromptNestedEntityOptions(message));
        public PromptNestedEntityResult GetNestedEntity(PromptNestedEntityOptions o)
        {
            var a = Host.Ask(o.Text);
            if (a == null || Host.IsCancel(a)) return new PromptNestedEntityResult(PromptStatus.Cancel, ObjectId.Null, Point3d.Origin, new ObjectId[0], Matrix3d.Identity);
            if (a.Length == 0 || Host.IsEnter(a)) return new PromptNestedEntityResult(PromptStatus.None, ObjectId.Null, Point3d.Origin, new ObjectId[0], Matrix3d.Identity);
            var k = o.Keywords.Match(a);
            if (k != null && !a.StartsWith("pick", StringComparison.OrdinalIgnoreCase)) return new PromptNestedEntityResult(PromptStatus.Keyword, ObjectId.Null, Point3d.Origin, new ObjectId[0], Matrix3d.Identity, k);
            var hit = Host.PickEntity(doc, a);
            if (hit == null) return new PromptNestedEntityResult(PromptStatus.Error, ObjectId.Null, Point3d.Origin, new ObjectId[0], Matrix3d.Identity);
            // "pick n/m" picks the m-th entity inside block reference n
            if (hit.Item1.obj is BlockReference br && hit.Item3 > 0)
            {
                var inner = ((BlockTableRecord)br.BlockTableRecord.obj).Cast<ObjectId>().ElementAtOrDefault(hit.Item3 - 1);
                if (!inner.IsNull) return new PromptNestedEntityResult(PromptStatus.OK, inner, hit.Item2, new[] { br.ObjectId }, br.BlockTransform);
            }
            return new PromptNestedEntityResult(PromptStatus.OK, hit.Item1, hit.Item2, new ObjectId[0], Matrix3d.Identity);
        }

        // --- selections ---
        public PromptSelectionResult GetSelection() => GetSelection(new PromptSelectionOptions(), null);
        public PromptSelectionResult GetSelection(SelectionFilter filter) => GetSelection(new PromptSelectionOptions(), filter);
        public PromptSelectionResult GetSelection(PromptSelectionOptions o) => GetSelection(o, null);
        public PromptSelectionResult GetSelection(PromptSelectionOptions o, SelectionFilter filter)
        {
            string a;
            while (true)
            {
                var msg = string.IsNullOrEmpty(o.MessageForAdding) ? "Select objects:" : o.MessageForAdding;
                a = Host.Ask(msg + (o.Keywords.Count > 0 ? " " + o.Keywords.GetDisplayString(true) : ""));
                if (a == null || Host.IsCancel(a)) return new PromptSelectionResult(PromptStatus.Cancel, null);
                if (a.Length == 0 || Host.IsEnter(a)) return new PromptSelectionResult(PromptStatus.Error, null);
                var k = o.Keywords.Match(a);
                if (k == null || Host.SelectionWords.Any(w => a.StartsWith(w, StringComparison.OrdinalIgnoreCase))) break;
                // a KeywordInput handler runs and the same selection prompt goes on
                if (!o.RaiseKeyword(k)) return new PromptSelectionResult(PromptStatus.Keyword, null) { StringResult = k };
            }
            var ids = Host.Select(doc, a);
            if (ids == null) { Host.Write("\n*Invalid selection*"); return new PromptSelectionResult(PromptStatus.Error, null); }
            var sel = ids.Where(i => i.obj is Entity e && (filter == null || filter.Matches(e)) && !(o.RejectObjectsOnLockedLayers && e.OnLockedLayer())).ToList();
            if (o.SingleOnly && sel.Count > 1) sel = sel.Take(1).ToList();
            return Result(sel, SelectionMethod.PickPoint);
        }
        private static PromptSelectionResult Result(List<ObjectId> ids, SelectionMethod m)
        {
            Host.Write("\n" + ids.Count + " found");
            if (ids.Count == 0) return new PromptSelectionResult(PromptStatus.Error, null);
            var s = new SelectionSet(ids, m); previous = s;
            return new PromptSelectionResult(PromptStatus.OK, s);
        }
        private IEnumerable<Entity> Candidates() => Host.SpaceEntities(doc.Database);
        private PromptSelectionResult Quiet(IEnumerable<Entity> es, SelectionFilter f, SelectionMethod m)
        {
            var ids = es.Where(e => f == null || f.Matches(e)).Select(e => e.ObjectId).ToList();
            if (ids.Count == 0) return new PromptSelectionResult(PromptStatus.Error, null);
            var s = new SelectionSet(ids, m); previous = s;
            return new PromptSelectionResult(PromptStatus.OK, s);
        }
        public PromptSelectionResult SelectAll() => SelectAll(null);
        public PromptSelectionResult SelectAll(SelectionFilter filter) => Quiet(Host.AllEntities(doc.Database), filter, SelectionMethod.NonGraphical);
        public PromptSelectionResult SelectWindow(Point3d a, Point3d b) => SelectWindow(a, b, null);
        public PromptSelectionResult SelectWindow(Point3d a, Point3d b, SelectionFilter f) => Quiet(Candidates().Where(e => Host.Inside(e, a, b)), f, SelectionMethod.Window);
        public PromptSelectionResult SelectCrossingWindow(Point3d a, Point3d b) => SelectCrossingWindow(a, b, null);
        public PromptSelectionResult SelectCrossingWindow(Point3d a, Point3d b, SelectionFilter f) => Quiet(Candidates().Where(e => Host.Crossing(e, a, b)), f, SelectionMethod.Crossing);
        public PromptSelectionResult SelectCrossingWindow(Point3d a, Point3d b, SelectionFilter f, bool forceSubEntitySelection) => SelectCrossingWindow(a, b, f);
        public PromptSelectionResult SelectCrossingPolygon(Point3dCollection poly) => SelectCrossingPolygon(poly, null);
        public PromptSelectionResult SelectCrossingPolygon(Point3dCollection poly, SelectionFilter f) => Quiet(Candidates().Where(e => Host.CrossingPolygon(e, poly)), f, SelectionMethod.Crossing);
        public PromptSelectionResult SelectFence(Point3dCollection fence) => SelectFence(fence, null);
        public PromptSelectionResult SelectFence(Point3dCollection fence, SelectionFilter f) => Quiet(Candidates().Where(e => Host.Fence(e, fence)), f, SelectionMethod.Fence);
        public PromptSelectionResult SelectLast() { var l = Candidates().LastOrDefault(); return Quiet(l == null ? new Entity[0] : new[] { l }, null, SelectionMethod.NonGraphical); }
        public PromptSelectionResult SelectImplied() => implied == null || implied.Count == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, implied);
        public void SetImpliedSelection(ObjectId[] ids) { implied = ids == null ? null : new SelectionSet(ids, SelectionMethod.NonGraphical); }
        public void SetImpliedSelection(SelectionSet s) { implied = s; }

        // --- jigs and drags ---
        public PromptResult Drag(Jig jig)
        {
            var prompts = new JigPrompts();
            var st = jig.Sampler(prompts);
            var r = prompts.last ?? new PromptResult(PromptStatus.OK, "");
            if (r.Status == PromptStatus.OK && st != SamplerStatus.Cancel)
            {
                if (jig is EntityJig ej) ej.Update();
                else if (jig is DrawJig dj) dj.WorldDraw(new WorldDraw());
            }
            if (st == SamplerStatus.Cancel && r.Status == PromptStatus.OK) r.Status = PromptStatus.Cancel;
            return r;
        }
        public PromptPointResult Drag(PromptDragOptions o)
        {
            var r = AskPoint(o.Text, o.Keywords, null, o.AllowNone);
            if (r.Status == PromptStatus.OK) { var m = Matrix3d.Identity; o.Callback?.Invoke(r.Value, ref m); }
            return r;
        }
        public PromptPointResult Drag(SelectionSet selection, string message, DragCallback callback) => Drag(new PromptDragOptions(selection, message, callback));

        // --- views and screen ---
        public ViewTableRecord GetCurrentView() => (ViewTableRecord)view.Clone();
        public void SetCurrentView(ViewTableRecord v) { view = (ViewTableRecord)v.Clone(); }
        public void Regen() { }
        public void UpdateScreen() { }
        public void SwitchToPaperSpace() { }

        /// <summary>Native commands are not built into this stand-in: they are printed, not run.</summary>
        public void Command(params object[] parameter) { Host.Write("\n(native command not run: " + string.Join(" ", parameter.Select(Host.Arg)) + ")"); }
        public CommandResult CommandAsync(params object[] parameter) { Command(parameter); return new CommandResult(); }

        public PromptFileNameResult GetFileNameForOpen(string message) => GetFileNameForOpen(new PromptOpenFileOptions(message));
        public PromptFileNameResult GetFileNameForOpen(PromptOpenFileOptions o) { var r = AskString(o.Message, true); return new PromptFileNameResult(r.Status, r.StringResult); }
        public PromptFileNameResult GetFileNameForSave(string message) => GetFileNameForSave(new PromptSaveFileOptions(message));
        public PromptFileNameResult GetFileNameForSave(PromptSaveFileOptions o) { var r = AskString(o.Message, true); return new PromptFileNameResult(r.Status, r.StringResult); }
    }

    public partial class CommandResult
    {
        public bool IsCompleted => true;
        public CommandResult GetAwaiter() => this;
        public void GetResult() { }
        public void OnCompleted(Action a) => a();
    }
}
