/*
 * Holds one set of temporary on-screen markers and keeps them in step with the active AutoCAD
 * document. A constructor builds the marker entities, either fixed-size ones in m_mrkers or
 * view-scaled groups in ScaleEntities. Draw then registers them as transients and subscribes to
 * the document's CommandWillStart and ViewChanged events. On each view change the scaled groups
 * are resized from the current VIEWSIZE and their transients are updated. When a starting command
 * matches ClearWhenMode, the item erases and disposes its entities and unsubscribes; the static
 * Markups list and Color are shared by all items.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;
using static System.StringSplitOptions;
using static Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode;

namespace lorlaVik.AutoCad.Debug
{
    public class MarkupItem
    {
        /// <summary>
        /// Names compared case-insensitively against each starting command, only when ClearWhenMode
        /// is Specify.
        /// </summary>
        public List<string> ClearCommands = new List<string>();
        public ClearWhen ClearWhenMode = ClearWhen.AnyCommand;
        public MarkupHow MarkupHowMode = MarkupHow.Highlight;
        /// <summary>
        /// Stays DirectTopmost unless the Highlight or Leader branch of the list constructor copies
        /// in the caller's mode for a non-empty list.
        /// </summary>
        public TransientDrawingMode TransientDrawingMode = TransientDrawingMode.DirectTopmost;
        public double ViewScale = 0.01;
        /// <summary>
        /// MaxScale and MinScale clamp GetScale only when above 0.00001, so the default of -1
        /// leaves the size unclamped.
        /// </summary>
        public double MaxScale = -1;
        public double MinScale = -1;
        /// <summary>
        /// Read when a constructor colours its markers, so changing it affects only markers built
        /// later.
        /// </summary>
        public static Autodesk.AutoCAD.Colors.Color Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, 1);
        public static List<MarkupItem> Markups = new List<MarkupItem>();
        /// <summary>
        /// Markers drawn at a fixed size; they are not rescaled when the view changes.
        /// </summary>
        List<Entity> m_mrkers = new List<Entity>();
        /// <summary>
        /// Groups that Doc_ViewChanged resizes through EntsTransform.Scale.
        /// </summary>
        public List<EntsTransform> ScaleEntities = new List<EntsTransform>();
        /// <summary>
        /// The last group built by a leader or scaling constructor; leader placement for later
        /// items reads its MarkupHow and Direction.
        /// </summary>
        public EntsTransform ScaleEntity = new EntsTransform();
        /// <summary>
        /// Empty viewport collection passed to every add, update and erase transient call.
        /// </summary>
        private IntegerCollection intColl = new IntegerCollection();

        public MarkupItem() { }
        /// <summary>
        /// Only the Rectangle, Offset, Highlight, Leader and default branches fill anything; Cloud
        /// and RoundRectangle leave the item empty, so HasEntity is false. Here ViewScale is the
        /// default 0.01 and no clamping applies.
        /// </summary>
        public MarkupItem(List<Entity> ents, MarkupHow mkh = MarkupHow.Highlight, TransientDrawingMode transientDrawingMode = TransientDrawingMode.Highlight)
        {
            switch (mkh)
            {
                case MarkupHow.Cloud:
                    break;
                case MarkupHow.RoundRectangle:
                    break;
                case MarkupHow.Rectangle:
                    foreach (var item in ents)
                    {
                        if (!item.Bounds.HasValue) continue;
                        var e = item.Bounds.Value;
                        // The gap is the smaller of twice the view scale and an eighth of width
                        // plus height; with scale 1 and a 4 × 4 box, min(2, 1) = 1.
                        e = e.GetOffset(Math.Min(GetScale(this.ViewScale) * 2, 0.125 * (e.Width() + e.Height())));
                        var pl = e.ToPolyline(true);
                        pl.Color = Color;
                        m_mrkers.Add(pl);
                    }
                    break;
                case MarkupHow.Offset:
                    foreach (var item in ents)
                    {
                        var curve = item.Clone() as Curve;
                        if (curve == null || !curve.Bounds.HasValue) continue;
                        var pts = curve.Coordinates();
                        var e = curve.Bounds.Value;
                        // The band half-width is the smaller of the view scale and 5 % of width
                        // plus height; below 0.001 the curve is skipped.
                        var r = Math.Min(GetScale(this.ViewScale), 0.05 * (e.Width() + e.Height()));
                        if (r < 0.001) continue;
                        List<Curve> offsets = new List<Curve>();
                        // A curve whose ends meet within 0.001 in 2D takes GetTwoOffset's result
                        // directly; offsets stays empty, so the joining block below is skipped for
                        // it.
                        if (pts[0].Dist2d(pts[pts.Count - 1]) < 0.001) m_mrkers.Add(curve.GetTwoOffset(r));
                        else
                        {
                            if (pts.Count > 1)
                            {
                                // For an open curve with at least two points, both ends are
                                // extended outward by r along the end segments so the band reaches
                                // past the endpoints.
                                pts.Insert(0, pts[0] + pts[1].GetVectorTo(pts[0]).GetNormal() * r);
                                pts.Add(pts[pts.Count - 1] + pts[pts.Count - 2].GetVectorTo(pts[pts.Count - 1]).GetNormal() * r);
                            }
                            var pl = pts.ToArray().FromVertexs();
                            offsets = pl.GetTwoOffset(r);
                        }
                        // Joins the two offsets into one closed outline: the points of the first,
                        // then those of the second in reverse.
                        if (offsets.Count == 2)
                        {
                            pts = offsets[0].Coordinates();
                            pts.Add(offsets[1].Coordinates().Reverse());
                            var mkr = pts.ToArray().FromVertexs();
                            mkr.Closed = true;
                            mkr.Color = Color;
                            m_mrkers.Add(mkr);
                        }
                    }
                    break;
                case MarkupHow.Highlight:
                    foreach (var item in ents)
                    {
                        // The given entities are drawn themselves, not copies, and ClearMarkers
                        // later disposes them.
                        m_mrkers.Add(item);
                        TransientDrawingMode = transientDrawingMode;
                    }
                    break;
                case MarkupHow.Leader:
                    foreach (var item in ents)
                    {
                        // Adds one empty EntsTransform per entity; the entities themselves are not
                        // kept.
                        ScaleEntities.Add(new EntsTransform());
                        TransientDrawingMode = transientDrawingMode;
                    }
                    break;
                default:
                    m_mrkers = ents.Clone();
                    break;
            }
            this.MarkupHowMode = mkh;
        }
        /// <summary>
        /// Builds a boxed text label with a leader line and a circle at pos, all sized by the view
        /// scale.
        /// </summary>
        public MarkupItem(Point3d pos, string strs, double vscale = 0.01, string sts = "", double min = -1, double max = -1)
        {
            ViewScale = vscale;
            MaxScale = max;
            MinScale = min;
            var scl = GetScale(vscale);
            var eds = new List<Entity>();
            int j = 0;
            // Blank lines are skipped and do not advance j, so kept lines stack downward 1.2 ×
            // height apart; with scale 2 the second kept line sits at y = -2.4.
            foreach (var str in strs.Split("\n"))
            {
                if (str.Trim() == "") continue;
                var t = new DBText();
                t.TextString = str.Trim();
                t.Height = Math.Max(0.001,scl);
                t.Position = Point3d.Origin.Move(0, -j++ * 1.2 * scl, 0);
                if (sts != "") t.SetTextStyle(sts, false, "", "Arial.ttf");
                eds.Add(t);
            }
            var exts = eds.GetExtents();
            if (eds.Count > 0)
            {
                // If no text is kept, or its extents are 0.001 or less in either direction,
                // nothing is added and the item stays empty.
                if (exts.Width() > 0.001 && exts.Height() > 0.001)
                {
                    // Four diagonal leader directions of ±1.5 on each axis; up-right (p0) is used
                    // unless another leader already exists.
                    var len = 1.5;
                    var p0 = Point3d.Origin.Move(len, len, 0);
                    var p1 = Point3d.Origin.Move(len, -len, 0);
                    var p2 = Point3d.Origin.Move(-len, len, 0);
                    var p3 = Point3d.Origin.Move(-len, -len, 0);
                    var plns = new List<Point3d>() { p0, p1, p2, p3 };
                    var ptg = p0;
                    // Only items already in Markups count, since the extension methods add this
                    // item after constructing it. The nearest stored leader Direction is made
                    // relative to pos and handed to Far with the four diagonals to pick this
                    // leader's direction.
                    if (Markups.Any(x => x.ScaleEntity.MarkupHow == MarkupHow.Leader))
                    {
                        var refpos = pos.Near(Markups.Where(x => x.ScaleEntity.MarkupHow == MarkupHow.Leader).Select(x => x.ScaleEntity.Direction));
                        ptg = refpos.Move(-pos.GetAsVector()).Far(plns);
                        EDs.Princ($"   near /p0={refpos.ToXY(ptg)} at {pos.ToXY()} Markups={Markups.Count}", "");
                    }
                    exts = exts.GetOffset(0.15 * scl);
                    var pll = exts.ToRoundedPolyline(90);
                    pll.ConstantWidth = Math.Max(0.05 * scl, 0.001);
                    pll.Color = Color;
                    eds.Add(pll);
                    // The leader runs from the origin to the chosen diagonal times the scale, for
                    // example to (3, 3) for scale 2 and p0.
                    var lin = new[] {  Point3d.Origin,
                                       new Point3d(ptg.X*scl,ptg.Y*scl, 0) }.FromVertexs();
                    lin.ConstantWidth = Math.Max(0.05 * scl, 0.001);
                    lin.Color = Color;
                    // Moves the text and frame so that the frame side facing the origin sits on
                    // the leader's end: the left side when the leader points right, otherwise the
                    // right side.
                    var m = Matrix3d.Displacement((lin.EndPoint.X > lin.StartPoint.X ? pll.MiddleLeft() : pll.MiddleRight()).GetVectorTo(lin.EndPoint));
                    foreach (var item in eds) item.TransformBy(m);
                    eds.Add(lin);
                    // Everything was built around the origin, so one displacement by pos puts the
                    // leader's start on the marked point.
                    foreach (var item in eds) item.TransformBy(Matrix3d.Displacement(pos.GetAsVector()));
                    var cir = new Circle(pos, Vector3d.ZAxis, 0.5 * scl);
                    cir.Color = Color;
                    eds.Add(cir);
                    exts = eds.GetExtents();
                    // Direction stores pos plus the unscaled diagonal, which later leaders compare
                    // against.
                    ScaleEntity = new EntsTransform() { Position = pos, Scaled = scl, Entities = eds, Centroid = exts.Center(), Direction = ptg.Move(pos), MarkupHow = MarkupHow.Leader };
                    ScaleEntities.Add(ScaleEntity);
                }
            }
        }
        /// <summary>
        /// Scales the given entities in place about pos, and MarkupScaling passes copies for this
        /// reason. MarkupHowMode keeps its default.
        /// </summary>
        public MarkupItem(List<Entity> ents, Point3d pos, double vscale = 0.01, double min = -1, double max = -1)
        {
            ViewScale = vscale;
            MaxScale = max;
            MinScale = min;
            var scale = GetScale(vscale);
            foreach (var item in ents) item.TransformBy(Matrix3d.Scaling(scale, pos));
            ScaleEntity = new EntsTransform() { Position = pos, Scaled = scale, Entities = ents, MarkupHow = MarkupHow.Highlight };
            ScaleEntities.Add(ScaleEntity);
        }
        /// <summary>
        /// Adds one circle per point, with a radius equal to the view scale, each in its own group
        /// with MarkupHow Center; an empty sequence leaves the item empty.
        /// </summary>
        public MarkupItem(IEnumerable<Point3d> Coordinates, double vscale = 0.01, double min = -1, double max = -1)
        {
            ViewScale = vscale;
            MaxScale = max;
            MinScale = min;
            var scale = GetScale(vscale);
            foreach (var item in Coordinates)
            {
                var cir = new Circle(item, Vector3d.ZAxis, scale);
                cir.Color = Color;
                ScaleEntities.Add(new EntsTransform() { Position = cir.Center, Entities = new List<Entity>() { cir }, Scaled = scale, Centroid = cir.Center, MarkupHow = MarkupHow.Center });
            }
        }
        public bool HasEntity => m_mrkers.Any() || ScaleEntities.Any();

        /// <summary>
        /// The size is VIEWSIZE times the factor, then clamped; VIEWSIZE 500 with 0.02 gives 10,
        /// which is cut to 5 if MaxScale is 5.
        /// </summary>
        private double GetScale(double vsscale)
        {
            var scl = Sysvar.VIEWSIZE * vsscale;
            if (MinScale > 0.00001 && scl < MinScale) scl = MinScale;
            if (MaxScale > 0.00001 && scl > MaxScale) scl = MaxScale;
            return scl;
        }
        /// <summary>
        /// Subscribes on the document that is active at the time of the call; each call subscribes
        /// again and adds the transients again.
        /// </summary>
        public void Draw()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            doc.CommandWillStart += new CommandEventHandler(doc_CommandWillStart);
            doc.ViewChanged += new EventHandler(Doc_ViewChanged);
            foreach (var item in m_mrkers)
                if (item != null) TransientManager.CurrentTransientManager.AddTransient(item, TransientDrawingMode, 128, intColl);
            foreach (var sce in ScaleEntities)
                foreach (var ent in sce.Entities)
                    if (ent != null)
                        TransientManager.CurrentTransientManager.AddTransient(ent, TransientDrawingMode, 128, intColl);

        }
        /// <summary>
        /// Only ScaleEntities follow the zoom; m_mrkers keep the size they were built at.
        /// </summary>
        void Doc_ViewChanged(object sender, EventArgs e)
        {
            var scale = GetScale(ViewScale);
            foreach (var ste in ScaleEntities)
            {
                ste.Scale(scale);
                foreach (var item in ste.Entities) TransientManager.CurrentTransientManager.UpdateTransient(item, intColl);
            }
        }
        /// <summary>
        /// Specify clears on a listed command, Regen when the command name passes an Any check with
        /// "REGEN", and AnyCommand on every command; other modes never clear here.
        /// </summary>
        void doc_CommandWillStart(object sender, CommandEventArgs e)
        {
            if ((ClearWhenMode == ClearWhen.Specify && ClearCommands.Any(x => x.ToUpper() == e.GlobalCommandName.ToUpper())) ||
               (ClearWhenMode == ClearWhen.Regen && e.GlobalCommandName.Any("REGEN")) ||
               ClearWhenMode == ClearWhen.AnyCommand)
                Clear();
        }
        /// <summary>
        /// Unsubscribing with new delegates works because delegate equality compares target and
        /// method. The item is not removed from Markups.
        /// </summary>
        public void Clear()
        {
            ClearMarkers();
            Document doc = Application.DocumentManager.MdiActiveDocument;
            doc.CommandWillStart -= new CommandEventHandler(doc_CommandWillStart);
            doc.ViewChanged -= new EventHandler(Doc_ViewChanged);
        }
        /// <summary>
        /// Erases and disposes every non-null entity, then empties both lists, so HasEntity turns
        /// false and a second call does nothing.
        /// </summary>
        private void ClearMarkers()
        {
            foreach (var item in m_mrkers)
            {
                if (item != null)
                {
                    TransientManager.CurrentTransientManager.EraseTransient(item, intColl);
                    item.Dispose();
                }
            }
            foreach (var item in ScaleEntities)
            {
                foreach (var ent in item.Entities)
                {
                    if (ent != null)
                    {
                        TransientManager.CurrentTransientManager.EraseTransient(ent, intColl);
                        ent.Dispose();
                    }
                }
            }
            ScaleEntities.Clear();
            m_mrkers.Clear();
        }
        /// <summary>
        /// Clears every item, then starts a fresh list, so items already cleared by a command are
        /// dropped here as well.
        /// </summary>
        public static void ClearMarkup()
        {
            foreach (var item in Markups)
                item.Clear();
            Markups = new List<MarkupItem>();
        }
    }
}
