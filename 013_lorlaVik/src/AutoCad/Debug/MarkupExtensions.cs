/*
 * Extension methods that turn extents, entities or points into a MarkupItem of temporary AutoCAD
 * graphics, draw it as transients in the active document and record it in the static
 * MarkupItem.Markups list so MarkupItem.ClearMarkup can remove it later. Each method builds the
 * item, optionally sets its clear mode, calls Draw and then adds the item to the list. Entity
 * inputs are copied through Clone before the item takes them, which matters because the item
 * disposes what it draws when it is cleared. The point and leader variants use view-relative sizes
 * that MarkupItem recomputes on every view change.
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using static Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;

namespace lorlaVik.AutoCad.Debug
{
    public static class MarkupExtensions
    {
        /// <summary>
        /// Outlines the extents with a closed polyline built from their full corner coordinates, in
        /// the given colour index. With the default Highlight mode the polyline itself is drawn.
        /// </summary>
        public static void MarkupSimple(this Extents3d e3d, int color = 1,
            TransientDrawingMode trm = Highlight, MarkupHow mkh = MarkupHow.Highlight, ClearWhen clear = ClearWhen.AnyCommand)
        {
            var pll = e3d.CoordinatesFull().ToPolyline(true);
            pll.ColorIndex = color;
            var eds = new List<Entity>() { pll };
            var mki = new MarkupItem(eds, mkh, trm);
            mki.ClearWhenMode = clear;
            mki.Draw();
            MarkupItem.Markups.Add(mki);
        }
        /// <summary>
        /// Wraps the single entity in a list and reuses the collection overload, so it is cloned
        /// like any other input.
        /// </summary>
        public static void Markup<T>(this T ent,
            TransientDrawingMode trm = Highlight, MarkupHow mkh = MarkupHow.Highlight, ClearWhen clear = ClearWhen.AnyCommand)
            where T : Entity => ent.ConvertToList().Markup(trm, mkh, clear);
        public static void Markup<T>(this IEnumerable<T> ents,
            TransientDrawingMode trm = Highlight, MarkupHow mkh = MarkupHow.Highlight, ClearWhen clear = ClearWhen.AnyCommand)
            where T : Entity
        {
            var mki = new MarkupItem(ents.Clone<Entity>(), mkh, trm);
            mki.ClearWhenMode = clear;
            mki.Draw();
            MarkupItem.Markups.Add(mki);
        }
        /// <summary>
        /// Scales copies of the entities about p by viewscale times VIEWSIZE, clamped to min and
        /// max when those are positive, and keeps them at that size relative to the view as it
        /// changes.
        /// </summary>
        public static void MarkupScaling<T>(this List<T> ents, Point3d p, double viewscale = 0.02,
            double min = -1, double max = -1,
            TransientDrawingMode trm = Highlight, MarkupHow mkh = MarkupHow.Highlight, ClearWhen clear = ClearWhen.AnyCommand)
            where T : Entity
        {
            var mki = new MarkupItem(ents.Clone<Entity>(), p, viewscale, min, max);
            mki.ClearWhenMode = clear;
            mki.Draw();
            MarkupItem.Markups.Add(mki);
        }
        public static void Markup(this IEnumerable<Point3d> pts, double viewscale = 0.01, double min = -1, double max = -1, short color = 1)
        {
            var mki = new MarkupItem(pts, viewscale, min, max);
            mki.Draw();
            MarkupItem.Markups.Add(mki);
        }
        /// <summary>
        /// Marks one point with a circle whose radius follows the view; for example 0.02 × a
        /// VIEWSIZE of 50 gives a radius of 1.
        /// </summary>
        public static void Markup(this Point3d p, double viewscale = 0.02, double min = -1, double max = -1)
        {
            var mki = new MarkupItem(p.ConvertToList(), viewscale, min, max);
            mki.Draw();
            MarkupItem.Markups.Add(mki);
        }
        /// <summary>
        /// strs may hold several lines separated by "\n", and tst, when not empty, names a text
        /// style for them.
        /// </summary>
        public static void MarkupLeader(this Point3d p, string strs, string tst = "", double viewscale = 0.02, double min = -1, double max = -1)
        {
            var mki = new MarkupItem(p, strs, viewscale, tst, min, max);
            mki.Draw();
            MarkupItem.Markups.Add(mki);
            EDs.Princ("new MarkupLeader: Centroid/Pos=" + mki.ScaleEntity.Centroid.ToXY(mki.ScaleEntity.Position), "");
        }
        public static void MarkupLeader<T>(this List<T> ents, List<Point3d> pts, short color = 1, double viewscale = 0.02,
           double min = -1, double max = -1)
            where T : Entity
        {
            // Sets the shared static colour, so it also applies to every MarkupItem built
            // afterwards, not only to these markers.
            MarkupItem.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByAci, color);
            var eds = new List<Entity>();
            // Pairs entities and points by index; with 3 entities and 5 points only the first 3
            // points get frames, though all 5 points still get circles below.
            for (int i = 0; i < Maths.Min(ents.Count, pts.Count); i++)
            {
                if (ents[i] == null) continue;
                // The frame is the entity's bounds grown by 5 % of their radius and turned into a
                // rounded polyline.
                var pll = ents[i].Bounds.Value.GetOffset(0.05 * ents[i].Bounds.Value.Radius()).ToRoundedPolyline(90);
                pll.ColorIndex = (int)color;
                eds.Add(pll);
                eds.Add(ents[i].Clone() as Entity);
                // p0 is chosen by Near from the frame's four side midpoints and anchors the
                // connector.
                var p0 = pts[i].Near(pll.BottomCenter(), pll.TopCenter(), pll.MiddleLeft(), pll.MiddleRight());
                // A connector line is added only when the point lies outside the frame's bounds.
                if (!pts[i].Inside(pll.Bounds.Value))
                {
                    var lin = new Line(pts[i], p0);
                    lin.ColorIndex = (int)color;
                    eds.Add(lin);
                }
            }
            // Frames, copies and lines go out as one Highlight markup and the points as a separate
            // circle markup, so one call adds two items to Markups.
            eds.Markup();
            pts.Markup(viewscale, min, max, color);
        }
    }
}
