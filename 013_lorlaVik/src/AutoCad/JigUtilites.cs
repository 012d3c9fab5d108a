/*
 * Converts PromptPointOptions into jig prompt options for points, distances and angles, and
 * defines two DrawJig classes that preview edits while the user drags. MoveAndExtendJig clones a
 * line and a boundary curve, and on each redraw moves a copy of the line by the drag vector and
 * extends it to the curve through Ents.MoveAndExtend. RotateJig acquires an angle in its sampler
 * and draws the given entities rotated about the Z axis through a base point. Both jigs store the
 * sampler's latest input in fields that WorldDraw reads on the next redraw.
 */
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.ApplicationServices;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;
using Color = Autodesk.AutoCAD.Colors.Color;

namespace lorlaVik.AutoCad
{
    public static class JigUtilities
    {
        /// <summary>
        /// Copies the message, the keywords with their default and append-to-message flag, and the
        /// base point into a new JigPromptPointOptions; a base point also switches the cursor to a
        /// rubber band. NullResponseAccepted is set only when AllowNone is true, and that
        /// assignment replaces the default input controls with 3D coordinates plus null response.
        /// </summary>
        public static JigPromptPointOptions ToJPPO(this PromptPointOptions ppo)
        {
            JigPromptPointOptions po = new(ppo.Message);

            if (ppo.Keywords.Count > 0)
            {
                foreach (Keyword k in ppo.Keywords) po.Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName);
                po.AppendKeywordsToMessage = ppo.AppendKeywordsToMessage;
                if (ppo.Keywords.Default != null) po.Keywords.Default = ppo.Keywords.Default;
            }
            if (ppo.UseBasePoint)
            {
                po.Cursor = CursorType.RubberBand;
                po.BasePoint = ppo.BasePoint;
                po.UseBasePoint = true;
            }
            if (ppo.AllowNone) po.UserInputControls = UserInputControls.Accept3dCoordinates | UserInputControls.NullResponseAccepted;
            return po;
        }
        /// <summary>
        /// Same copying as ToJPPO, but NullResponseAccepted is OR'd in whatever AllowNone is: with
        /// AllowNone false the controls keep their defaults plus null response, with it true they
        /// become Accept3dCoordinates plus null response.
        /// </summary>
        public static JigPromptDistanceOptions ToJPDO(this PromptPointOptions ppo)
        {
            JigPromptDistanceOptions po = new(ppo.Message);
            if (ppo.Keywords.Count > 0)
            {
                foreach (Keyword k in ppo.Keywords) po.Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName);
                po.AppendKeywordsToMessage = ppo.AppendKeywordsToMessage;
                if (ppo.Keywords.Default != null) po.Keywords.Default = ppo.Keywords.Default;
            }
            if (ppo.UseBasePoint)
            {
                po.Cursor = CursorType.RubberBand;
                po.BasePoint = ppo.BasePoint;
                po.UseBasePoint = true;
            }
            if (ppo.AllowNone) po.UserInputControls = UserInputControls.Accept3dCoordinates;

            po.UserInputControls |= UserInputControls.NullResponseAccepted;
            return po;
        }
        /// <summary>
        /// Angle counterpart of ToJPDO with the same input-control rules, so a null response is
        /// accepted in every case.
        /// </summary>
        public static JigPromptAngleOptions ToJPAO(this PromptPointOptions ppo)
        {
            JigPromptAngleOptions po = new(ppo.Message);
            if (ppo.Keywords.Count > 0)
            {
                foreach (Keyword k in ppo.Keywords) po.Keywords.Add(k.GlobalName, k.LocalName, k.DisplayName);
                po.AppendKeywordsToMessage = ppo.AppendKeywordsToMessage;
                if (ppo.Keywords.Default != null) po.Keywords.Default = ppo.Keywords.Default;
            }
            if (ppo.UseBasePoint)
            {
                po.Cursor = CursorType.RubberBand;
                po.BasePoint = ppo.BasePoint;
                po.UseBasePoint = true;
            }
            if (ppo.AllowNone) po.UserInputControls = UserInputControls.Accept3dCoordinates;
            po.UserInputControls |= UserInputControls.NullResponseAccepted;
            return po;
        }
    }

    /// <summary>
    /// Previews moving a line along the drag vector and extending it to a boundary curve; both
    /// inputs are cloned in the constructor, so the recoloring and moving done during preview act
    /// on copies, not on the caller's entities.
    /// </summary>
    public class MoveAndExtendJig : DrawJig
    {
        public Point3d dragPoint;
        public Point3d basePoint;
        JigPromptPointOptions moptions;
        public Line? IncreaseEnt;
        Curve? BoundEnt;
        Matrix3d XForm;
        /// <summary>
        /// Read from the active document's editor when the jig is created, so a document must be
        /// active; the constructor uses it to map the base point from UCS to world coordinates.
        /// </summary>
        public Matrix3d UCS = Application.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem;
        Random rand = new();
        public MoveAndExtendJig(Entity BoundEnt, Entity IncreaseEnt, Point3d bspt, JigPromptPointOptions options)
        {

            moptions = options;
            this.IncreaseEnt = IncreaseEnt.Clone() as Line;
            this.BoundEnt = BoundEnt.Clone() as Curve;

            basePoint = bspt.TransformBy(UCS);
        }
        protected override bool WorldDraw(WorldDraw draw)
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            WorldGeometry geo = draw.Geometry;
            if (geo != null)
            {

                // Each redraw gives the line and the boundary a random color index from 1 to 10,
                // because Random.Next excludes its upper bound.
                IncreaseEnt.ColorIndex = rand.Next(1, 11);
                // The move is applied to a fresh clone on each redraw, so movements do not pile up
                // on IncreaseEnt.
                Line? le = IncreaseEnt.Clone() as Line;
                BoundEnt.ColorIndex = rand.Next(1, 11);
                geo.Draw(BoundEnt.Drawable);
                var vets = basePoint.GetVectorTo(dragPoint);
                // Only when Ents.MoveAndExtend reports success is the moved line drawn and
                // dragPoint reset to its midpoint; otherwise only the boundary is shown.
                if (Ents.MoveAndExtend(le, BoundEnt, vets, Intersect.ExtendThis))
                {
                    geo.PushModelTransform(Matrix3d.Identity);
                    geo.Draw(le.Drawable);

                    geo.PopModelTransform();

                    dragPoint = Coords.MidPoint(le.StartPoint, le.EndPoint);
                }
            }
            return true;
        }
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            PromptPointResult res;

            res = prompts.AcquirePoint(moptions);
            // Any non-OK status, including keyword input or a null response, ends the drag as
            // cancelled.
            if (res.Status != PromptStatus.OK) return SamplerStatus.Cancel;
            dragPoint = res.Value;
            XForm = Matrix3d.Displacement(basePoint.GetVectorTo(dragPoint));


            return SamplerStatus.OK;
        }
    }



    /// <summary>
    /// Previews rotating a set of entities about the Z axis through basePoint by the angle acquired
    /// in Sampler; Transform exposes the matrix used in the latest redraw.
    /// </summary>
    public class RotateJig : DrawJig
    {
        public Point3d basePoint;
        public Point3d dragPoint;
        private Matrix3d xform;
        private List<Entity> entities;

        private JigPromptAngleOptions options;

        public PromptDoubleResult Result;

        public Matrix3d Transform
        {
            get { return xform; }
        }
        public RotateJig(DBObjectCollection ents, Point3d basePoint, JigPromptAngleOptions options)
        {
            this.basePoint = basePoint;
            this.entities = ents.ToList<Entity>();
            this.options = options;
        }

        protected override bool WorldDraw(WorldDraw draw)
        {
            var geo = draw.Geometry;
            // The angle is in radians; for example a value of π/2 turns each entity a quarter turn
            // counterclockwise around basePoint as seen from +Z.
            xform = Matrix3d.Rotation(this.Result.Value, Vector3d.ZAxis, basePoint);
            // The entities themselves stay unchanged: the rotation is applied only as a model
            // transform around their drawing, and PopModelTransform restores the previous
            // transform.
            geo.PushModelTransform(xform);
            foreach (var ent in entities)
            {
                geo.Draw(ent);
            }
            geo.PopModelTransform();
            return true;
        }
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {

            // Sampler returns OK for every sample whatever the prompt status, so the full result,
            // status included, is kept in Result for the caller to inspect.
            this.Result = prompts.AcquireAngle(options);
            return SamplerStatus.OK;
        }
    }



}
