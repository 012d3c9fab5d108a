// Part of the plain stand-in for AutoCAD's .NET API, written for this project: the host side that the
// runner drives. It holds the answer lines, reads the drawing lines, picks and selects entities, queues
// commands and types into, checks and clicks the named controls of dialogs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using WinForms = System.Windows.Forms;

namespace AcStandIn
{
    public static partial class Host
    {
        private static readonly List<string> answers = new List<string>();
        private static readonly List<string> queued = new List<string>();
        public static string CurrentCommand { get; set; }
        private static int unanswered;
        private static readonly CultureInfo inv = CultureInfo.InvariantCulture;

        public static void Write(string message) { Console.Write(message); }
        public static void AddAnswers(IEnumerable<string> lines) => answers.AddRange(lines);
        public static void PushAnswers(IEnumerable<string> lines) => answers.InsertRange(0, lines);
        public static int AnswersLeft => answers.Count;
        public static string PeekAnswer() => answers.Count == 0 ? null : answers[0];

        /// <summary>The next answer line for a prompt, echoed after the prompt; null when none is left (a cancel).</summary>
        public static string Ask(string prompt)
        {
            var p = (prompt ?? "").TrimStart('\n', '\r');
            if (answers.Count == 0)
            {
                Write("\n" + p + " *Cancel* (no answer left)");
                // a command that asks again and again after its answers ran out is stopped, as a user would stop it
                if (++unanswered > 50) throw new Autodesk.AutoCAD.Runtime.Exception(Autodesk.AutoCAD.Runtime.ErrorStatus.UserBreak, "no answers left");
                return null;
            }
            unanswered = 0;
            var a = answers[0]; answers.RemoveAt(0);
            Write("\n" + p + (p.EndsWith(" ") ? "" : " ") + a);
            return a.Trim();
        }
        public static bool IsCancel(string a) => string.Equals(a, "esc", StringComparison.OrdinalIgnoreCase) || string.Equals(a, "cancel", StringComparison.OrdinalIgnoreCase);
        public static bool IsEnter(string a) => a.Length == 0 || string.Equals(a, "enter", StringComparison.OrdinalIgnoreCase);

        public static void Queue(string command) { Write("\n[queued] " + command.TrimEnd()); queued.Add(command); }
        public static List<string> TakeQueued() { var q = queued.ToList(); queued.Clear(); return q; }

        public static string Fmt(Point3d p) => p.X.ToString(inv) + "," + p.Y.ToString(inv) + "," + p.Z.ToString(inv);
        public static string Arg(object o) => o is Point3d p ? Fmt(p) : o is double d ? d.ToString(inv) : Convert.ToString(o, inv);

        /// <summary>x,y[,z]; @dx,dy[,dz] relative to the base point; @dist&lt;angle in degrees.</summary>
        public static Point3d? ParsePoint(string a, Point3d basePoint)
        {
            a = a.Trim(); bool rel = a.StartsWith("@"); if (rel) a = a.Substring(1);
            var polar = a.Split('<');
            if (rel && polar.Length == 2 && TryNum(polar[0], out var dist) && TryNum(polar[1], out var ang))
            { var r = ang * Math.PI / 180; return basePoint + new Vector3d(dist * Math.Cos(r), dist * Math.Sin(r), 0); }
            var parts = a.Split(',');
            if (parts.Length < 2 || parts.Length > 3) return null;
            var v = new double[3];
            for (int i = 0; i < parts.Length; i++) if (!TryNum(parts[i], out v[i])) return null;
            var p = new Point3d(v[0], v[1], v[2]);
            return rel ? basePoint + p.GetAsVector() : p;
        }
        private static bool TryNum(string s, out double d) => double.TryParse(s.Trim(), NumberStyles.Float, inv, out d);

        // ---------- entities of the drawing ----------

        public static IEnumerable<Entity> SpaceEntities(Database db)
        {
            var ms = (BlockTableRecord)db.CurrentSpaceId.obj;
            foreach (var id in ms) if (id.obj is Entity e && !e.erased) yield return e;
        }
        public static IEnumerable<Entity> AllEntities(Database db)
        {
            foreach (var id in (BlockTable)db.BlockTableId.obj)
                if (id.obj is BlockTableRecord b && b.IsLayout)
                    foreach (var eid in b) if (eid.obj is Entity e && !e.erased) yield return e;
        }

        public static readonly string[] SelectionWords = { "pick", "all", "window", "crossing", "last", "previous", "layer", "type" };

        /// <summary>"pick n[/m] [x,y]" (n counts the entities of the current space from 1) or a point: the nearest entity.</summary>
        public static Tuple<ObjectId, Point3d, int> PickEntity(Document doc, string a)
        {
            var ents = SpaceEntities(doc.Database).ToList();
            var t = Tokens(a);
            if (t.Count > 0 && t[0].Equals("pick", StringComparison.OrdinalIgnoreCase) && t.Count > 1)
            {
                var nm = t[1].Split('/');
                if (!int.TryParse(nm[0], out var n) || n < 1 || n > ents.Count) return null;
                int m = nm.Length > 1 && int.TryParse(nm[1], out var mm) ? mm : 0;
                var e = ents[n - 1];
                Point3d p;
                if (t.Count > 2 && ParsePoint(t[2], Point3d.Origin) is Point3d pp) p = pp;
                else p = Near(e);
                return Tuple.Create(e.ObjectId, p, m);
            }
            var q = ParsePoint(a, Point3d.Origin);
            if (q == null) return null;
            Entity best = null; double bd = double.MaxValue;
            foreach (var e in ents)
            {
                double d;
                try { d = e is Curve c ? c.GetClosestPointTo(q.Value, false).DistanceTo(q.Value) : Dist(e, q.Value); } catch (System.Exception) { continue; }
                if (d < bd) { bd = d; best = e; }
            }
            return best == null ? null : Tuple.Create(best.ObjectId, q.Value, 0);
        }
        private static Point3d Near(Entity e)
        {
            try { if (e is Curve c) return c.GetPointAtParameter((c.StartParam + c.EndParam) / 2); } catch (System.Exception) { }
            return e.ExtentPoints().FirstOrDefault();
        }
        private static double Dist(Entity e, Point3d q)
        {
            var ps = e.Pieces();
            if (ps.Count > 0) return ps.Min(p => p.At(p.Closest(q, false)).DistanceTo(q));
            return e.ExtentPoints().Select(p => p.DistanceTo(q)).DefaultIfEmpty(double.MaxValue).Min();
        }

        /// <summary>all | pick n n ... | window x,y x,y | crossing x,y x,y | last | previous | layer NAME | type DXFNAME | x,y</summary>
        public static List<ObjectId> Select(Document doc, string a)
        {
            var ents = SpaceEntities(doc.Database).ToList();
            var t = Tokens(a); if (t.Count == 0) return null;
            var w = t[0].ToLowerInvariant();
            switch (w)
            {
                case "all": return ents.Select(e => e.ObjectId).ToList();
                case "pick":
                    var r = new List<ObjectId>();
                    foreach (var s in t.Skip(1)) { if (!int.TryParse(s, out var n) || n < 1 || n > ents.Count) return null; r.Add(ents[n - 1].ObjectId); }
                    return r;
                case "window":
                case "crossing":
                    if (t.Count < 3) return null;
                    var p1 = ParsePoint(t[1], Point3d.Origin); var p2 = ParsePoint(t[2], Point3d.Origin);
                    if (p1 == null || p2 == null) return null;
                    return ents.Where(e => w == "window" ? Inside(e, p1.Value, p2.Value) : Crossing(e, p1.Value, p2.Value)).Select(e => e.ObjectId).ToList();
                case "last": return ents.Count == 0 ? new List<ObjectId>() : new List<ObjectId> { ents.Last().ObjectId };
                case "layer": return ents.Where(e => t.Count > 1 && string.Equals(e.Layer, t[1], StringComparison.OrdinalIgnoreCase)).Select(e => e.ObjectId).ToList();
                case "type": return ents.Where(e => t.Count > 1 && string.Equals(Autodesk.AutoCAD.Runtime.DxfNames.Of(e.GetType()), t[1], StringComparison.OrdinalIgnoreCase)).Select(e => e.ObjectId).ToList();
            }
            var hit = PickEntity(doc, a);
            return hit == null ? null : new List<ObjectId> { hit.Item1 };
        }

        private static List<Point3d> Pts(Entity e) { try { return e.ExtentPoints().ToList(); } catch (System.Exception) { return new List<Point3d>(); } }
        public static bool Inside(Entity e, Point3d a, Point3d b)
        {
            var pts = Pts(e); if (pts.Count == 0) return false;
            double x0 = Math.Min(a.X, b.X), x1 = Math.Max(a.X, b.X), y0 = Math.Min(a.Y, b.Y), y1 = Math.Max(a.Y, b.Y);
            return pts.All(p => p.X >= x0 - 1e-9 && p.X <= x1 + 1e-9 && p.Y >= y0 - 1e-9 && p.Y <= y1 + 1e-9);
        }
        private static Point3dCollection Rect(Point3d a, Point3d b) => new Point3dCollection(new[] { new Point3d(a.X, a.Y, 0), new Point3d(b.X, a.Y, 0), new Point3d(b.X, b.Y, 0), new Point3d(a.X, b.Y, 0) });
        public static bool Crossing(Entity e, Point3d a, Point3d b) => CrossingPolygon(e, Rect(a, b));
        public static bool CrossingPolygon(Entity e, Point3dCollection poly)
        {
            if (Pts(e).Any(p => InPoly(poly, p))) return true;
            var closed = new Point3dCollection(poly.Cast<Point3d>().Concat(new[] { poly[0] }).ToArray());
            if (Fence(e, closed)) return true;
            // the polygon lies inside a closed curve: count it when a corner is inside
            return e is Curve c && c.Closed && poly.Cast<Point3d>().Any(p => PointInCurve(c, p));
        }
        public static bool Fence(Entity e, Point3dCollection fence)
        {
            List<Piece> ps; try { ps = e.Pieces(); } catch (System.Exception) { return false; }
            for (int i = 0; i + 1 < fence.Count; i++)
            {
                var seg = new LinePiece(new Point3d(fence[i].X, fence[i].Y, 0), new Point3d(fence[i + 1].X, fence[i + 1].Y, 0), 0, 1);
                foreach (var p in ps) if (PieceMath.Intersect(Flat(p), false, seg, false).Count > 0) return true;
            }
            return false;
        }
        private static Piece Flat(Piece p) => p.Transformed(Matrix3d.Projection(new Plane(), Vector3d.ZAxis));
        private static bool InPoly(Point3dCollection poly, Point3d p)
        {
            bool inside = false;
            for (int i = 0, j = poly.Count - 1; i < poly.Count; j = i++)
            {
                var a = poly[i]; var b = poly[j];
                if ((a.Y > p.Y) != (b.Y > p.Y) && p.X < (b.X - a.X) * (p.Y - a.Y) / (b.Y - a.Y) + a.X) inside = !inside;
            }
            return inside;
        }
        public static bool PointInCurve(Curve c, Point3d p)
        {
            var poly = new Point3dCollection();
            foreach (var pc in c.Pieces()) { int n = pc is ArcPiece ? 32 : 1; for (int k = 0; k < n; k++) poly.Add(pc.At(pc.P0 + (pc.P1 - pc.P0) * k / n)); }
            return poly.Count > 2 && InPoly(poly, p);
        }
        // ---------- the drawing lines ----------

        public static List<string> Tokens(string line)
        {
            var r = new List<string>(); var sb = new StringBuilder(); bool q = false, any = false;
            foreach (var ch in line)
            {
                if (ch == '"') { q = !q; any = true; continue; }
                if (char.IsWhiteSpace(ch) && !q) { if (any) r.Add(sb.ToString()); sb.Clear(); any = false; continue; }
                sb.Append(ch); any = true;
            }
            if (any) r.Add(sb.ToString());
            return r;
        }

        private static BlockTableRecord defining;

        /// <summary>Adds one drawing line's entity to the model space (or to the block being defined).
        /// line x,y x,y | pline x,y[:bulge] ... [closed] | circle x,y r | arc x,y r startDeg endDeg |
        /// text x,y height "string" | mtext x,y height "string" | point x,y | layer NAME [color] [linetype=NAME] |
        /// hatch PATTERN x,y x,y x,y ... | dim x1,y1 x2,y2 x,y ["text"] (aligned) | box x,y,z x,y,z (solid) | linetype NAME ["description"] |
        /// style NAME [font=FILE bigfont=FILE height=H width=W] | dimstyle NAME [textstyle=NAME dimtxt=2.5 ...] |
        /// block NAME [x,y] ... endblock | attdef TAG x,y height "default" | dynprop NAME value | insert NAME x,y [TAG=value ...];
        /// options on entity lines: layer=NAME color=N rotation=deg scale=s xdata=APP|code:value|...</summary>
        public static void AddDrawingLine(Database db, string line)
        {
            var t = Tokens(line); if (t.Count == 0) return;
            if (defining != null && defining.db != db) defining = null; // a block left open in another drawing
            var opts = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            var args = new List<string>();
            foreach (var s in t.Skip(1))
            {
                var eq = s.IndexOf('=');
                if (eq > 0 && !s.StartsWith("\"") && !char.IsDigit(s[0]) && s[0] != '-') opts[s.Substring(0, eq)] = s.Substring(eq + 1); else args.Add(s);
            }
            var kind = t[0].ToLowerInvariant();
            var lt = (LayerTable)db.LayerTableId.obj;
            if (kind == "layer")
            {
                if (!lt.Has(args[0]))
                {
                    var l = new LayerTableRecord { Name = args[0] }; if (args.Count > 1) l.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, short.Parse(args[1]));
                    if (opts.TryGetValue("linetype", out var ltn)) l.LinetypeObjectId = ((LinetypeTable)db.LinetypeTableId.obj)[ltn];
                    lt.Add(l);
                }
                return;
            }
            if (kind == "style")
            {
                var st = (TextStyleTable)db.TextStyleTableId.obj;
                if (!st.Has(args[0])) st.Add(new TextStyleTableRecord { Name = args[0] });
                var r = (TextStyleTableRecord)st[args[0]].obj;
                if (opts.TryGetValue("font", out var font)) r.FileName = font;
                if (opts.TryGetValue("bigfont", out var big)) r.BigFontFileName = big;
                if (opts.TryGetValue("height", out var th)) r.TextSize = N(th);
                if (opts.TryGetValue("width", out var tw)) r.XScale = N(tw);
                return;
            }
            if (kind == "dimstyle")
            {
                // dimstyle NAME [textstyle=NAME] [dimtxt=2.5 dimasz=...]: any dimension variable by its name
                var dt = (DimStyleTable)db.DimStyleTableId.obj;
                if (!dt.Has(args[0])) dt.Add(new DimStyleTableRecord { Name = args[0] });
                var r = (DimStyleTableRecord)dt[args[0]].obj;
                foreach (var o in opts)
                {
                    if (o.Key.Equals("textstyle", StringComparison.OrdinalIgnoreCase)) { r.Dimtxsty = ((TextStyleTable)db.TextStyleTableId.obj)[o.Value]; continue; }
                    var pi = typeof(DimStyleTableRecord).GetProperties().FirstOrDefault(x => x.CanWrite && x.Name.Equals(o.Key, StringComparison.OrdinalIgnoreCase));
                    if (pi == null) throw new FormatException("no dimension variable " + o.Key);
                    pi.SetValue(r, pi.PropertyType == typeof(ObjectId) ? (o.Value.Length == 0 ? ObjectId.Null : ((BlockTable)db.BlockTableId.obj)[o.Value]) : pi.PropertyType == typeof(bool) ? (object)(o.Value == "1" || o.Value.Equals("true", StringComparison.OrdinalIgnoreCase)) : Convert.ChangeType(o.Value, pi.PropertyType, inv));
                }
                return;
            }
            if (kind == "linetype")
            {
                var ltt = (LinetypeTable)db.LinetypeTableId.obj;
                if (!ltt.Has(args[0])) ltt.Add(new LinetypeTableRecord { Name = args[0], AsciiDescription = args.Count > 1 ? args[1] : "" });
                return;
            }
            if (kind == "block")
            {
                var bt = (BlockTable)db.BlockTableId.obj;
                defining = new BlockTableRecord { Name = args[0], Origin = args.Count > 1 ? P(args[1]) : Point3d.Origin };
                bt.Add(defining); return;
            }
            if (kind == "endblock") { defining = null; return; }
            if (kind == "dynprop")
            {
                // dynprop NAME value: a dynamic property of the block being defined, a number or a text
                var num = double.TryParse(args[1], NumberStyles.Float, inv, out var dv);
                defining.dynProps.Add(new DynamicBlockReferenceProperty { PropertyName = args[0], Value = num ? (object)dv : args[1], UnitsType = num ? DynamicBlockReferencePropertyUnitsType.Distance : DynamicBlockReferencePropertyUnitsType.NoUnits });
                return;
            }
            Entity e;
            switch (kind)
            {
                case "line": e = new Line(P(args[0]), P(args[1])); break;
                case "pline":
                    var pl = new Polyline(); int i = 0;
                    foreach (var a in args)
                    {
                        if (a.Equals("closed", StringComparison.OrdinalIgnoreCase)) { pl.Closed = true; continue; }
                        var pb = a.Split(':'); var p = P(pb[0]);
                        pl.AddVertexAt(i++, new Point2d(p.X, p.Y), pb.Length > 1 ? N(pb[1]) : 0, 0, 0);
                    }
                    e = pl; break;
                case "circle": e = new Circle(P(args[0]), Vector3d.ZAxis, N(args[1])); break;
                case "arc": e = new Arc(P(args[0]), N(args[1]), N(args[2]) * Math.PI / 180, N(args[3]) * Math.PI / 180); break;
                case "text": e = new DBText { Position = P(args[0]), Height = N(args[1]), TextString = args.Count > 2 ? args[2] : "" }; break;
                case "mtext": e = new MText { Location = P(args[0]), TextHeight = N(args[1]), Contents = args.Count > 2 ? args[2] : "" }; break;
                case "point": e = new DBPoint(P(args[0])); break;
                case "box":
                    var b0 = P(args[0]); var b1 = P(args[1]); var so = new Solid3d();
                    so.CreateBox(Math.Abs(b1.X - b0.X), Math.Abs(b1.Y - b0.Y), Math.Abs(b1.Z - b0.Z));
                    so.TransformBy(Matrix3d.Displacement(Point3d.Origin.GetVectorTo(b0 + (b1 - b0) / 2))); e = so; break;
                case "hatch":
                    var h = new Hatch(); h.SetHatchPattern(HatchPatternType.PreDefined, args[0]);
                    var loop = new Point2dCollection(); foreach (var a in args.Skip(1)) { var p = P(a); loop.Add(new Point2d(p.X, p.Y)); }
                    h.AppendLoop(HatchLoopTypes.Outermost, loop, null); e = h; break;
                case "dim": e = new AlignedDimension(P(args[0]), P(args[1]), P(args[2]), args.Count > 3 ? args[3] : "", db.Dimstyle); break;
                case "attdef": e = new AttributeDefinition(P(args[1]), args.Count > 3 ? args[3] : "", args[0], args[0], db.Textstyle) { Height = N(args[2]) }; break;
                case "insert":
                    var bt2 = (BlockTable)db.BlockTableId.obj;
                    e = new BlockReference(P(args[1]), bt2[args[0]]);
                    break;
                default: throw new FormatException("unknown drawing line: " + line);
            }
            if (opts.TryGetValue("rotation", out var rot))
            {
                var r = N(rot) * Math.PI / 180;
                if (e is DBText dt) dt.Rotation = r; else if (e is MText mt) mt.Rotation = r; else if (e is BlockReference brr) brr.Rotation = r;
            }
            if (opts.TryGetValue("scale", out var sc) && e is BlockReference bs) bs.ScaleFactors = new Scale3d(N(sc));
            var owner = defining ?? (BlockTableRecord)((BlockTable)db.BlockTableId.obj)[BlockTableRecord.ModelSpace].obj;
            owner.AppendEntity(e);
            if (opts.TryGetValue("layer", out var layer))
            {
                if (!lt.Has(layer)) lt.Add(new LayerTableRecord { Name = layer });
                e.Layer = layer;
            }
            if (opts.TryGetValue("color", out var col)) e.ColorIndex = int.Parse(col);
            if (opts.TryGetValue("xdata", out var xd))
            {
                // a '|' splits only before the next group code, so values may hold '|'
                var parts = System.Text.RegularExpressions.Regex.Split(xd, @"\|(?=1\d{3}:)"); var app = parts[0];
                var ra = (RegAppTable)db.RegAppTableId.obj; if (!ra.Has(app)) ra.Add(new RegAppTableRecord { Name = app });
                var vals = new List<TypedValue> { new TypedValue(1001, app) };
                foreach (var p in parts.Skip(1))
                {
                    var cv = p.Split(new[] { ':' }, 2); var code = int.Parse(cv[0]);
                    if (code == 1001 && !ra.Has(cv[1])) ra.Add(new RegAppTableRecord { Name = cv[1] }); // 1001:APP starts another application's data
                    object v = code == 1070 ? (object)short.Parse(cv[1]) : code == 1071 ? (object)int.Parse(cv[1]) : code >= 1010 && code <= 1042 && code != 1010 ? (object)N(cv[1]) : code == 1010 ? (object)P(cv[1]) : cv[1];
                    vals.Add(new TypedValue(code, v));
                }
                e.XData = new ResultBuffer(vals.ToArray());
            }
            if (e is BlockReference br)
            {
                // attributes from the block's definitions, values from TAG=value options
                foreach (var id in (BlockTableRecord)br.BlockTableRecord.obj)
                    if (id.obj is AttributeDefinition ad && !ad.Constant)
                    {
                        var ar = new AttributeReference(); ar.SetAttributeFromBlock(ad, br.BlockTransform);
                        if (opts.TryGetValue(ad.Tag, out var val)) ar.TextString = val;
                        br.AttributeCollection.AppendAttribute(ar);
                    }
            }
        }
        private static Point3d P(string s) => ParsePoint(s, Point3d.Origin) ?? throw new FormatException("not a point: " + s);
        private static double N(string s) => double.Parse(s, NumberStyles.Float, inv);

        /// <summary>Reads a drawing file written by Database.SaveAs of another run: its lines are drawing lines where they parse.</summary>
        public static void ReadDrawingFile(Database db, string path)
        {
            defining = null;
            foreach (var l in System.IO.File.ReadAllLines(path))
            {
                var s = l.Trim();
                if (s.Length == 0 || s.StartsWith("#")) continue;
                try { AddDrawingLine(db, s); } catch (System.Exception) { }
            }
            defining = null;
        }

        // ---------- dialogs ----------

        private static readonly string[] dialogWords = { "type", "check", "uncheck", "select", "click", "close", "file" };
        public static bool IsDialogLine(string a)
        {
            if (a == null) return false;
            var t = Tokens(a); return t.Count > 0 && dialogWords.Contains(t[0].ToLowerInvariant());
        }
        private static WinForms.Timer timer;
        private static readonly HashSet<WinForms.Form> busy = new HashSet<WinForms.Form>();

        /// <summary>Starts applying dialog answer lines to the newest visible form while a message loop runs.</summary>
        public static void StartDialogDriver()
        {
            if (timer != null) return;
            timer = new WinForms.Timer { Interval = 150 };
            timer.Tick += (s, e) => DriveOnce();
            timer.Start();
        }
        public static bool AnyFormOpen => WinForms.Application.OpenForms.Cast<WinForms.Form>().Any(f => f.Visible);
        private static void DriveOnce()
        {
            var form = WinForms.Application.OpenForms.Cast<WinForms.Form>().LastOrDefault(f => f.Visible && !f.IsDisposed);
            if (form == null || busy.Contains(form) || !IsDialogLine(PeekAnswer())) return;
            busy.Add(form);
            var a = answers[0]; answers.RemoveAt(0);
            Write("\n[dialog " + (form.Name.Length > 0 ? form.Name : form.Text) + "] " + a);
            // run after the timer's Tick returns, so that a modal dialog the action opens is driven too
            form.BeginInvoke((Action)(() =>
            {
                try { Apply(form, Tokens(a)); }
                catch (System.Exception ex) { Write("\n[dialog error] " + ex.GetType().Name + ": " + ex.Message); }
                finally { busy.Remove(form); }
            }));
        }
        private static void Apply(WinForms.Form form, List<string> t)
        {
            var word = t[0].ToLowerInvariant();
            if (word == "close") { form.Close(); return; }
            if (word == "file") { ChooseFile(form, string.Join(" ", t.Skip(1))); return; }
            var name = t.Count > 1 ? t[1] : "";
            var rest = string.Join(" ", t.Skip(2));
            var c = Find(form, name);
            if (c == null)
            {
                var item = FindItem(form, name);
                if (item != null && word == "click") { item.PerformClick(); return; }
                Write(" (no control named " + name + ")"); return;
            }
            switch (word)
            {
                case "type":
                    if (c is WinForms.NumericUpDown nu) nu.Value = decimal.Parse(rest, inv);
                    else if (c is WinForms.ComboBox cb && cb.DropDownStyle == WinForms.ComboBoxStyle.DropDownList) SelectIn(cb, rest);
                    else c.Text = rest;
                    break;
                case "check":
                case "uncheck":
                    var on = word == "check";
                    if (c is WinForms.CheckBox ch) ch.Checked = on; else if (c is WinForms.RadioButton rb) rb.Checked = on;
                    break;
                case "select":
                    if (c is WinForms.ListControl lc) SelectIn(lc, rest);
                    else if (c is WinForms.TabControl tc) { var i = Index(rest, tc.TabPages.Cast<WinForms.TabPage>().Select(p => p.Text).ToList()); if (i >= 0) tc.SelectedIndex = i; }
                    else if (c is WinForms.ListView lv) { var i = Index(rest, lv.Items.Cast<WinForms.ListViewItem>().Select(x => x.Text).ToList()); if (i >= 0) { lv.Items[i].Selected = true; lv.Items[i].Focused = true; } }
                    else if (c is WinForms.DataGridView dg) { var i = int.Parse(rest.TrimStart('#')); dg.CurrentCell = dg.Rows[i].Cells[0]; dg.Rows[i].Selected = true; }
                    break;
                case "click":
                    if (c is WinForms.Button b) b.PerformClick();
                    else if (c is WinForms.RadioButton r2) r2.Checked = true;
                    else if (c is WinForms.CheckBox c2) c2.Checked = !c2.Checked;
                    else typeof(WinForms.Control).GetMethod("OnClick", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).Invoke(c, new object[] { EventArgs.Empty });
                    break;
            }
        }
        /// <summary>An open or save file dialog: its file-name box (the first combo box that takes typing) gets the path, then Open/Save is clicked.</summary>
        private static void ChooseFile(WinForms.Form form, string path)
        {
            var box = All(form).OfType<WinForms.ComboBox>().FirstOrDefault(x => x.DropDownStyle != WinForms.ComboBoxStyle.DropDownList);
            if (box == null) { Write(" (no file-name box)"); return; }
            box.Text = path;
            var b = Find(form, "Open") ?? Find(form, "Save");
            if (b is WinForms.Button ok) ok.PerformClick(); else Write(" (no Open/Save button)");
        }
        private static IEnumerable<WinForms.Control> All(WinForms.Control root)
        {
            foreach (WinForms.Control c in root.Controls) { yield return c; foreach (var d in All(c)) yield return d; }
        }
        private static void SelectIn(WinForms.ListControl lc, string what)
        {
            var items = lc is WinForms.ComboBox cb ? cb.Items.Cast<object>().Select(lc.GetItemText).ToList() : ((WinForms.ListBox)lc).Items.Cast<object>().Select(lc.GetItemText).ToList();
            var i = Index(what, items);
            if (i < 0) { Write(" (no item " + what + ")"); return; }
            lc.SelectedIndex = i;
        }
        private static int Index(string what, List<string> items)
        {
            if (what.StartsWith("#") && int.TryParse(what.Substring(1), out var n)) return n < items.Count ? n : -1;
            var i = items.FindIndex(x => string.Equals(x, what, StringComparison.OrdinalIgnoreCase));
            if (i < 0 && int.TryParse(what, out var k) && k < items.Count) i = k;
            return i;
        }
        /// <summary>A control by its name, else a button or check by its caption (as on message boxes).</summary>
        private static WinForms.Control Find(WinForms.Control root, string name) => FindBy(root, name, false) ?? FindBy(root, name, true);
        private static WinForms.Control FindBy(WinForms.Control root, string name, bool byText)
        {
            foreach (WinForms.Control c in root.Controls)
            {
                if (!byText && string.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)) return c;
                if (byText && c is WinForms.ButtonBase && string.Equals(c.Text.Replace("&", ""), name, StringComparison.OrdinalIgnoreCase)) return c;
                var f = FindBy(c, name, byText); if (f != null) return f;
            }
            return null;
        }
        private static WinForms.ToolStripItem FindItem(WinForms.Control root, string name)
        {
            foreach (WinForms.Control c in root.Controls)
            {
                if (c is WinForms.ToolStrip ts)
                    foreach (WinForms.ToolStripItem it in ts.Items)
                    {
                        if (string.Equals(it.Name, name, StringComparison.OrdinalIgnoreCase)) return it;
                        if (it is WinForms.ToolStripDropDownItem dd) foreach (WinForms.ToolStripItem sub in dd.DropDownItems) if (string.Equals(sub.Name, name, StringComparison.OrdinalIgnoreCase)) return sub;
                    }
                var f = FindItem(c, name); if (f != null) return f;
            }
            return null;
        }
        /// <summary>Pumps messages while forms are open and dialog lines remain (for modeless forms and palettes) or a dialog
        /// line's handler has still to run or return (it may take the prompt lines after it), until a click queues a command;
        /// true when one did.</summary>
        public static bool PumpDialogs()
        {
            while (queued.Count == 0 && (busy.Any(f => !f.IsDisposed) || AnyFormOpen && IsDialogLine(PeekAnswer())))
            {
                WinForms.Application.DoEvents();
                System.Threading.Thread.Sleep(20);
            }
            WinForms.Application.DoEvents();
            return queued.Count > 0;
        }

        /// <summary>One line per entity of a space, numbered from 1.</summary>
        public static IEnumerable<string> Listing(Database db, ObjectId space)
        {
            int n = 0;
            foreach (var id in (BlockTableRecord)space.obj)
                if (id.obj is Entity e && !e.erased)
                {
                    string d; try { d = e.Describe(); } catch (System.Exception ex) { d = e.GetType().Name + " (" + ex.Message + ")"; }
                    yield return "[" + (++n) + "] " + d;
                }
        }
    }
}
