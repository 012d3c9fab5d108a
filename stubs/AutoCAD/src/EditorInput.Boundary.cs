// A plain stand-in for AutoCAD's .NET API (Editor.TraceBoundary), written for this project: the
// boundary around a point is traced through the curves of the current space (arcs as short chords).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.EditorInput
{
    public sealed partial class Editor
    {
        /// <summary>The closed polyline around the seed point formed by the curves of the space (islands are not traced).</summary>
        public DBObjectCollection TraceBoundary(Point3d seedPoint, bool detectIslands)
        {
            var r = new DBObjectCollection();
            var loop = BoundaryTrace.Around(AcStandIn.Host.SpaceEntities(doc.Database).OfType<Curve>(), new Point2d(seedPoint.X, seedPoint.Y));
            if (loop == null) return r;
            var pl = new Polyline { Closed = true };
            for (int i = 0; i < loop.Count; i++) pl.AddVertexAt(i, loop[i], 0, 0, 0);
            r.Add(pl);
            return r;
        }
    }

    internal static partial class BoundaryTrace
    {
        private const double Tol = 1e-7;

        private static IEnumerable<Tuple<Point2d, Point2d>> Segments(Curve c)
        {
            List<Piece> ps; try { ps = c.Pieces(); } catch (System.Exception) { yield break; }
            foreach (var p in ps)
            {
                int n = p is ArcPiece a ? Math.Max(2, (int)Math.Ceiling(Math.Abs(a.Sweep) / (Math.PI / 18))) : 1;
                for (int k = 0; k < n; k++)
                {
                    var s = p.At(p.P0 + (p.P1 - p.P0) * k / n); var e = p.At(p.P0 + (p.P1 - p.P0) * (k + 1) / n);
                    if (s.DistanceTo(e) > Tol) yield return Tuple.Create(new Point2d(s.X, s.Y), new Point2d(e.X, e.Y));
                }
            }
        }

        public static List<Point2d> Around(IEnumerable<Curve> curves, Point2d seed)
        {
            var segs = curves.SelectMany(Segments).ToList();
            // split every segment where others cross or touch it
            var cuts = segs.Select(s => new List<double> { 0, 1 }).ToList();
            for (int i = 0; i < segs.Count; i++)
                for (int j = i + 1; j < segs.Count; j++)
                {
                    var a = segs[i]; var b = segs[j];
                    var p = CurveMath.LineLine(new Point3d(a.Item1.X, a.Item1.Y, 0), new Vector3d(a.Item2.X - a.Item1.X, a.Item2.Y - a.Item1.Y, 0),
                        new Point3d(b.Item1.X, b.Item1.Y, 0), new Vector3d(b.Item2.X - b.Item1.X, b.Item2.Y - b.Item1.Y, 0), out var s, out var t);
                    if (p.HasValue && s > -Tol && s < 1 + Tol && t > -Tol && t < 1 + Tol) { cuts[i].Add(s); cuts[j].Add(t); }
                }
            var nodes = new List<Point2d>();
            int Node(Point2d q) { var i = nodes.FindIndex(n => n.DistanceTo(q) < 1e-6 * Math.Max(1, Math.Abs(q.X) + Math.Abs(q.Y))); if (i >= 0) return i; nodes.Add(q); return nodes.Count - 1; }
            var adj = new Dictionary<int, HashSet<int>>();
            for (int i = 0; i < segs.Count; i++)
            {
                var ts = cuts[i].Select(x => Math.Max(0, Math.Min(1, x))).Distinct().OrderBy(x => x).ToList();
                var a = segs[i].Item1; var d = segs[i].Item2 - a;
                for (int k = 0; k + 1 < ts.Count; k++)
                {
                    int u = Node(a + d * ts[k]), v = Node(a + d * ts[k + 1]);
                    if (u == v) continue;
                    (adj.TryGetValue(u, out var su) ? su : adj[u] = new HashSet<int>()).Add(v);
                    (adj.TryGetValue(v, out var sv) ? sv : adj[v] = new HashSet<int>()).Add(u);
                }
            }
            // the nearest edge hit by a ray from the seed to +X, turned so that the seed lies on its left
            int su0 = -1, sv0 = -1; double best = double.MaxValue;
            foreach (var kv in adj)
                foreach (var v in kv.Value)
                {
                    var a = nodes[kv.Key]; var b = nodes[v];
                    if ((a.Y > seed.Y) == (b.Y > seed.Y)) continue;
                    var x = a.X + (seed.Y - a.Y) * (b.X - a.X) / (b.Y - a.Y);
                    if (x <= seed.X || x >= best) continue;
                    var cross = (b.X - a.X) * (seed.Y - a.Y) - (b.Y - a.Y) * (seed.X - a.X);
                    if (cross > 0) { best = x; su0 = kv.Key; sv0 = v; }
                }
            if (su0 < 0) return null;
            // walk with the face on the left: at each node take the edge turning most to the left
            var loop = new List<int> { su0 }; int pu = su0, pv = sv0;
            for (int guard = 0; guard < 100000; guard++)
            {
                if (pv == su0) break;
                loop.Add(pv);
                var back = nodes[pu] - nodes[pv]; var ba = Math.Atan2(back.Y, back.X);
                int next = -1; double bestTurn = double.MaxValue;
                foreach (var w in adj[pv])
                {
                    var d = nodes[w] - nodes[pv]; var cw = ba - Math.Atan2(d.Y, d.X);
                    while (cw <= 1e-12) cw += 2 * Math.PI;
                    if (cw < bestTurn) { bestTurn = cw; next = w; }
                }
                pu = pv; pv = next;
            }
            // dangling edges are walked out and back: drop those spikes
            for (bool again = true; again && loop.Count > 2;)
            {
                again = false;
                for (int i = 0; i < loop.Count && loop.Count > 2; i++)
                    if (loop[(i - 1 + loop.Count) % loop.Count] == loop[(i + 1) % loop.Count]) { loop.RemoveAt(i); loop.RemoveAt(i % loop.Count); again = true; break; }
            }
            var pts = loop.Select(i => nodes[i]).ToList();
            double area = 0; for (int i = 0; i < pts.Count; i++) { var p = pts[i]; var q = pts[(i + 1) % pts.Count]; area += p.X * q.Y - q.X * p.Y; }
            if (area <= 0) return null;
            // drop the points that lie on a straight run
            var r = new List<Point2d>();
            for (int i = 0; i < pts.Count; i++)
            {
                var p = pts[(i - 1 + pts.Count) % pts.Count]; var c = pts[i]; var n = pts[(i + 1) % pts.Count];
                var cr = (c.X - p.X) * (n.Y - c.Y) - (c.Y - p.Y) * (n.X - c.X);
                if (Math.Abs(cr) > 1e-9 * Math.Max(1, (c - p).Length * (n - c).Length)) r.Add(c);
            }
            return r.Count >= 3 ? r : null;
        }
    }
}
