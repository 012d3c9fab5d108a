/*
 * Lets a user pick polyline vertices in AutoCAD by running a drag jig once per point and
 * rebuilding it after each answer. GetPolylinePTS owns the vertex list and passes that same list
 * into every new JigPolyline, so each jig's prompt and preview match the vertices gathered so far.
 * Keywords let the user undo, close, pick an existing curve, or reuse the last saved list in
 * SuccessGetPTS.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public class JigPolyline : DrawJig
    {
        /// <summary>
        /// Cursor position from the latest Sampler call; GetPolylinePTS reads it after an OK drag
        /// to append the vertex.
        /// </summary>
        public Autodesk.AutoCAD.Geometry.Point3d dragPoint;
        public Autodesk.AutoCAD.Geometry.Point3d basePoint;
        private Autodesk.AutoCAD.EditorInput.JigPromptPointOptions moptions;
        private List<Point3d> pts = new List<Point3d>();
        private bool needtoclose = false;
        /// <summary>
        /// With no vertices the prompt offers Select as default, plus Last when a saved list has at
        /// least two points; otherwise it rubber-bands from the last vertex and offers Undo, and
        /// from three vertices on makes Close the default.
        /// </summary>
        public JigPolyline(List<Point3d> _pts, bool _needtoclose = false)
        {
            needtoclose = _needtoclose;
            pts = _pts;
            moptions = new JigPromptPointOptions(pts.Count == 0 ? "\nSpecify start point" : "\nSpecify next point or ");
            moptions.UserInputControls = UserInputControls.NullResponseAccepted;
            if (pts.Count > 0)
            {
                moptions.BasePoint = pts.Last();
                moptions.UseBasePoint = true;
                moptions.Keywords.Add("Undo");
                if (pts.Count > 2)
                {
                    moptions.Keywords.Add("Close");
                    moptions.Keywords.Default = "Close";
                }
            }
            else
            {
                moptions.Keywords.Add("Select");
                moptions.Keywords.Default = "Select";
                if (JigPolylineExtensions.SuccessGetPTS.Count>1)
                   moptions.Keywords.Add("Last");
            }
        }
        /// <summary>
        /// Draws the committed vertices as one polyline, then a segment from the last vertex to the
        /// cursor and, when closing is requested and two or more vertices exist, one from the first
        /// vertex to the cursor.
        /// </summary>
        protected override bool WorldDraw(WorldDraw draw)
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            WorldGeometry geo = draw.Geometry;
            if (geo != null)
            {
                if (pts.Count > 1)
                {
                    geo.DrawPLine(pts.ToArray());
                    if (needtoclose)
                    geo.DrawPLine(new[] { pts.First(), dragPoint });
                }
                if (pts.Count > 0)
                    geo.DrawPLine(new[] { pts.Last(), dragPoint });
            }
            return true;
        }
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            PromptPointResult res = prompts.AcquirePoint(moptions);
            // A keyword or cancel ends this drag; GetPolylinePTS then reads the status that
            // ed.Drag returns.
            if (res.Status != PromptStatus.OK) return SamplerStatus.Cancel;
            dragPoint = res.Value;
            return SamplerStatus.OK;
        }
    }
    public static class JigPolylineExtensions
    {
        public static List<Point3d> GetPolygonForSelection(this Editor ed)
        {
            List<Point3d> resultPTS = new List<Point3d>();
            List<Point3d> pts = ed.GetPolylinePTS(true);
            return pts.ToCollection().GetPolygonForSelection();
        }
        /// <summary>
        /// Returns an empty list unless three points remain after dropping near-duplicate
        /// neighbours, then closes the ring. Example: (0,0),(10,0),(10,0.000001),(10,10) keeps
        /// (0,0),(10,0),(10,10) and appends (0,0), giving four points.
        /// </summary>
        public static List<Point3d> GetPolygonForSelection(this Point3dCollection pts0)
        {
            List<Point3d> pts = new();
            if (pts0.Count<3) return pts;
            pts.Add(pts0[0]);
            for (int i = 1; i < pts0.Count; i++)
                if (pts.Last().DistanceTo(pts0[i]) > 1E-05) pts.Add(pts0[i]);
            if (pts.Count < 3) return new List<Point3d>();
            // The start point is appended only when the ring is still open, so closed input is not
            // closed twice.
            if (pts[0].DistanceTo(pts.Last()) > 1E-11)
                pts.Add(pts[0]);
            return pts;
        }
        public static Line GetLine(this Editor ed)
        {
            PromptPointOptions pointOpts = new("\nSpecify base point");
            pointOpts.AllowNone = true;
            var res = ed.GetPoint(pointOpts);
            if (res.Status != PromptStatus.OK) return null;
            Point3d pt0 = res.Value.ToWCS();
            pointOpts.Message = "\nSpecify directional point";
            // The second prompt rubber-bands from the first point as entered, while both stored
            // points go through ToWCS; any non-OK result, including an empty Enter, yields null.
            pointOpts.BasePoint = res.Value;
            pointOpts.UseBasePoint = true;
            res = ed.GetPoint(pointOpts);
            if (res.Status != PromptStatus.OK) return null;
            Point3d pt1 = res.Value.ToWCS();
            return new Line(pt0, pt1);
        }
        /// <summary>
        /// Holds the latest list with at least two points, offered through Last when a jig starts
        /// with no vertices.
        /// </summary>
        public static List<Point3d> SuccessGetPTS = new List<Point3d>();
        public static List<Point3d> GetPolylinePTS(this Editor ed, bool needclosed = false)
        {
            List<Point3d> pts = new List<Point3d>();
            JigPolyline drag = new JigPolyline(pts,needclosed);
            PromptResult dres = ed.Drag(drag);
            while (dres.Status == PromptStatus.Keyword || dres.Status == PromptStatus.OK)
            {
                if (dres.Status == PromptStatus.Keyword)
                {
                    if (dres.StringResult == "Last" && SuccessGetPTS.Count>1)
                        return SuccessGetPTS;
                    if (dres.StringResult == "Undo" && pts.Count > 0)
                        pts.RemoveAt(pts.Count - 1);
                    else if (dres.StringResult == "Close" && pts.Count > 1)
                    {
                        pts.Add(pts[0]);
                        break;
                    }
                    if(dres.StringResult == "Select")
                    {
                        Autodesk.AutoCAD.EditorInput.PromptEntityOptions peOpt = new("\nSelect a polyline");
                        peOpt.SetRejectMessage("Polyline only");
                        peOpt.AddAllowedClass(typeof(Curve), false);
                        PromptEntityResult per = ed.GetEntity(peOpt);
                        if (per.Status == PromptStatus.OK)
                        {
                            // A picked curve's coordinates replace the whole list and end the
                            // loop; a failed pick just prompts again.
                            pts = per.ObjectId.Coordinates().ToList();
                            break;
                        }
                    }
                }
                else
                {
                    pts.Add(drag.dragPoint);
                    if (pts.Count > 1)
                    {
                        EDs.WriteLine("Last length is " + pts.Last().DistanceTo(pts[pts.Count - 2]).ToString(3), "");
                    }
                }
                // A new jig is required because prompt text, base point and keywords are fixed in
                // the constructor from the current vertex count.
                drag = new JigPolyline(pts, needclosed);
                dres = ed.Drag(drag);
            }
            // The copy keeps later changes to pts from altering the saved list.
            if (pts.Count > 1)
                SuccessGetPTS  = new List<Point3d>(pts);
            return pts;
        }
        public static Curve GetPolyline(this Editor ed)
        {
            List<Point3d> pts = ed.GetPolylinePTS();
            return Curves.FromVertexs(pts.ToCollection());
        }
    }
}
