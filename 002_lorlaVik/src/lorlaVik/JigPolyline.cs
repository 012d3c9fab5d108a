/*
 * Lets the user pick polyline vertices in the AutoCAD editor with a rubber-band preview, then
 * turns them into a vertex list, a closed selection polygon or a curve. GetPolylinePTS runs a loop
 * that restarts a fresh JigPolyline after every click or keyword, so the prompt and keywords
 * always match the current vertex count. Every run that yields two or more points is copied into
 * the shared static SuccessGetPTS, which the next run offers back through the "Last" keyword.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using lorlaVik.AutoCad;
using System;
using System.Collections.Generic;
using System.Linq;
using Acg = Autodesk.AutoCAD.Geometry;

namespace lorlaVik
{
    public static class JigPolylineExtensions
    {
        /// <summary>
        /// Collects points interactively, then cleans and closes them through the Point3dCollection
        /// overload.
        /// </summary>
        public static List<Point3d> GetPolygonForSelection(this Editor ed, bool needclosed = false)
        {
            var pts = ed.GetPolylinePTS(needclosed);
            return pts.ToCollection().GetPolygonForSelection();
        }

        /// <summary>
        /// Builds a closed ring for polygon selection: near-duplicate neighbours are dropped and
        /// the first point is appended at the end. Example: A, A+(0,0,1e-6), B, C gives A, B, C, A.
        /// Fewer than three usable points give an empty list.
        /// </summary>
        public static List<Point3d> GetPolygonForSelection(this Point3dCollection pts0)
        {
            var pts = new List<Point3d>();
            if (pts0.Count < 3) return pts;
            pts.Add(pts0[0]);
            // Each point is compared only with the last point kept, so a run of near-identical
            // points collapses to its first one.
            for (int i = 1; i < pts0.Count; i++) if (pts.Last().DistanceTo(pts0[i]) > 1e-5) pts.Add(pts0[i]);
            if (pts.Count < 3) return [];
            // Appends the first point only when the ring is not already closed.
            if (pts[0].DistanceTo(pts.Last()) > 1e-11) pts.Add(pts[0]);
            return pts;
        }

        /// <summary>
        /// Ends on finish, Close, a picked curve, "Last", or any status other than OK or Keyword,
        /// such as a cancel. In that last case the points gathered so far are still returned.
        /// </summary>
        public static List<Point3d> GetPolylinePTS(this Editor ed, bool needclosed = false)
        {
            var pts = new List<Point3d>();
            JigPolyline jig = new JigPolyline(pts, needclosed);
            var status = ed.Drag(jig);
            while (status.Status == PromptStatus.Keyword || status.Status == PromptStatus.OK)
            {
                if (status.Status == PromptStatus.Keyword)
                {
                    // Returns the stored list itself and leaves SuccessGetPTS unchanged.
                    if (status.StringResult == "Last" && SuccessGetPTS.Count > 1) return SuccessGetPTS;
                    else if (status.StringResult == "Undo" && pts.Count > 0) pts.RemoveAt(pts.Count - 1);
                    else if (status.StringResult == "Close" && pts.Count > 1)
                    {
                        // Repeats the first vertex so the returned list is explicitly closed.
                        pts.Add(pts[0]);
                        break;
                    }
                    else if (status.StringResult.Eq("finish")) break;
                    else if (status.StringResult == "Select")
                    {
                        var ent = new PromptEntityOptions("\nSelect a polyline");
                        ent.SetRejectMessage("Polyline only");
                        ent.AddAllowedClass(typeof(Curve), false);
                        var rs = ed.GetEntity(ent);
                        if (rs.Status == PromptStatus.OK)
                        {
                            // Replaces, rather than extends, any points already picked with the
                            // chosen curve's coordinates.
                            pts = rs.ObjectId.Coordinates().ToList();
                            break;
                        }
                    }
                }
                else if (status.Status == PromptStatus.OK)
                {
                    pts.Add(jig.dragPoint);
                    if (pts.Count > 1)
                    {
                        $"Last length is {pts.Last().DistanceTo(pts[pts.Count - 2]).ToString(3)}".WriteLine();
                    }
                }
                // A new jig is needed because its prompt, base point and keywords are fixed in its
                // constructor from the current count.
                jig = new JigPolyline(pts, needclosed);
                status = ed.Drag(jig);
            }
            // Stores a copy, so later edits to the returned list do not alter what "Last" offers.
            if (pts.Count > 1) SuccessGetPTS = new List<Point3d>(pts);
            return pts;
        }

        /// <summary>
        /// Shared across all calls. It holds the most recent result with two or more points.
        /// </summary>
        public static List<Point3d> SuccessGetPTS = new List<Point3d>();

        public static Curve GetPolyline(this Editor ed, bool needclosed = false)
        {
            var pts = ed.GetPolylinePTS(needclosed);
            return Curves.FromVertexs(pts.ToCollection());
        }


        /// <summary>
        /// Previews the points as a temporary curve in colour index 9.
        /// </summary>
        public static void DrawPLine(this WorldGeometry geo, params Point3d[] pts)
        {
            var poly = Curves.FromVertexs(pts);
            poly.ColorIndex = 9;
            geo.Draw(poly);
        }
    }
    /// <summary>
    /// Draw jig for a single point pick. It shares the caller's list, so the caller's edits are
    /// seen by the next jig built on it.
    /// </summary>
    public class JigPolyline : DrawJig
    {

        public Point3d dragPoint;
        public Point3d basePoint;
        JigPromptPointOptions moptions;

        List<Point3d> pts = new List<Point3d>();

        bool needtoclose = false;
        public JigPolyline(List<Point3d> _pts, bool _needtoclose = false)
        {
            needtoclose = _needtoclose;
            pts = _pts;
            // With no points yet, the pick has no base point and offers Select, plus Last when a
            // stored result exists. After the first point, it rubber-bands from the last vertex
            // and offers Undo.
            moptions = new JigPromptPointOptions(pts.Count == 0 ? "\nSpecify start point" : "\nSpecify next point or ");
            moptions.UserInputControls = UserInputControls.UseBasePointElevation;
            if (pts.Count > 0)
            {
                moptions.BasePoint = pts.Last();
                moptions.UseBasePoint = true;
                moptions.Keywords.Add("Undo");//此處加入要呼叫的選項              
                // Close and finish appear only from the third vertex on, and Close only when a
                // closed shape was asked for.
                if (pts.Count > 2)
                {

                    if (needtoclose)
                    {
                        moptions.Keywords.Add("Close");//此處加入要呼叫的選項              
                    }
                    moptions.Keywords.Add("finish");
                    moptions.Keywords.Default = "finish";
                }
            }
            else
            {
                moptions.Keywords.Add("Select");//此處加入要呼叫的選項              
                moptions.Keywords.Default = "Select";
                if (JigPolylineExtensions.SuccessGetPTS.Count > 1) moptions.Keywords.Add("Last");
            }


        }

        /// <summary>
        /// Keeps the cursor position in dragPoint for WorldDraw. A pick status other than OK
        /// cancels the sample.
        /// </summary>
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            var rs = prompts.AcquirePoint(moptions);
            if (!(rs.Status == PromptStatus.OK)) return SamplerStatus.Cancel;
            this.dragPoint = rs.Value;
            return SamplerStatus.OK;
        }


        /// <summary>
        /// Draws the fixed segments once two vertices exist, plus a leg from the last vertex to the
        /// cursor.
        /// </summary>
        protected override bool WorldDraw(WorldDraw draw)
        {
            WorldGeometry geo = draw.Geometry;

            if (geo != null)
            {
                if (pts.Count > 1)
                {
                    geo.DrawPLine(pts.ToArray());
                    // Also previews the closing leg from the first vertex to the cursor.
                    if (needtoclose) geo.DrawPLine(pts.First(), dragPoint);
                }
                if (pts.Count > 0)
                    geo.DrawPLine(pts.Last(), dragPoint);


            }
            return true;
        }
    }

}
