using System;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace GalleRia
{
    /// <summary>
    /// Places a block reference: first its position, then its rotation about that position.
    /// </summary>
    public class BlockMovingRotating : EntityJig
    {
        Point3d pos;
        double angle;
        int stage;

        BlockMovingRotating(BlockReference br) : base(br)
        {
            pos = br.Position;
            angle = br.Rotation;
        }

        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            if (stage == 0)
            {
                var r = prompts.AcquirePoint(new JigPromptPointOptions("\nInsertion point: "));
                if (r.Status != PromptStatus.OK) return SamplerStatus.Cancel;
                if (r.Value.IsEqualTo(pos)) return SamplerStatus.NoChange;
                pos = r.Value;
            }
            else
            {
                var r = prompts.AcquireAngle(new JigPromptAngleOptions("\nRotation: ") { BasePoint = pos, UseBasePoint = true });
                if (r.Status != PromptStatus.OK) return SamplerStatus.Cancel;
                if (r.Value == angle) return SamplerStatus.NoChange;
                angle = r.Value;
            }
            return SamplerStatus.OK;
        }

        protected override bool Update()
        {
            var br = (BlockReference)Entity;
            br.Position = pos;
            br.Rotation = angle;
            return true;
        }

        /// <summary>
        /// True when both the position and the rotation were given.
        /// </summary>
        public static bool Jig(BlockReference br)
        {
            var ed = Application.DocumentManager.MdiActiveDocument.Editor;
            var jig = new BlockMovingRotating(br);
            for (jig.stage = 0; jig.stage < 2; jig.stage++)
                if (ed.Drag(jig).Status != PromptStatus.OK) return false;
            return true;
        }
    }

    /// <summary>
    /// Draws a polyline point by point; after the keyword Arc each new segment is an arc tangent
    /// to the one before, after Line a straight segment. Enter ends it.
    /// </summary>
    public class BulgePolyJig : EntityJig
    {
        Point3d last;
        bool arc;
        Matrix3d ucs;

        BulgePolyJig(Polyline pl, Matrix3d ucs) : base(pl) { this.ucs = ucs; }

        Polyline Pl => (Polyline)Entity;

        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            var o = new JigPromptPointOptions("\nNext point [Arc/Line]: ") { UserInputControls = UserInputControls.NullResponseAccepted };
            o.Keywords.Add("Arc");
            o.Keywords.Add("Line");
            o.BasePoint = Pl.GetPoint3dAt(Pl.NumberOfVertices - 2);
            o.UseBasePoint = true;
            var r = prompts.AcquirePoint(o);
            if (r.Status == PromptStatus.Keyword) { arc = r.StringResult == "Arc"; return SamplerStatus.OK; }
            if (r.Status != PromptStatus.OK) return SamplerStatus.Cancel;
            if (r.Value.IsEqualTo(last)) return SamplerStatus.NoChange;
            last = r.Value;
            return SamplerStatus.OK;
        }

        protected override bool Update()
        {
            int n = Pl.NumberOfVertices;
            Pl.SetPointAt(n - 1, new Point2d(last.X, last.Y));
            double bulge = 0;
            if (arc && n > 2)
            {
                Point3d p0 = Pl.GetPoint3dAt(n - 3), p1 = Pl.GetPoint3dAt(n - 2);
                // The tangent is the direction of the segment before; the chord angle to it is
                // half the included angle, and the bulge is the tangent of a quarter of that.
                Vector3d xdir = p0.GetVectorTo(p1);
                if (Pl.GetBulgeAt(n - 3) != 0)
                    xdir = xdir.RotateBy(2 * Math.Atan(Pl.GetBulgeAt(n - 3)), Vector3d.ZAxis);
                if (xdir.Length > 0)
                    bulge = Math.Tan(JigUtils.ComputeAngle(p1, last, xdir.GetNormal(), ucs) / 2);
            }
            Pl.SetBulgeAt(n - 2, bulge);
            return true;
        }

        /// <summary>
        /// Returns the polyline added to model space, or null when fewer than two points were
        /// given.
        /// </summary>
        public static Entity RunBulgePolyJig()
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            var ppr = ed.GetPoint("\nStart point: ");
            if (ppr.Status != PromptStatus.OK) return null;
            var pl = new Polyline();
            pl.AddVertexAt(0, new Point2d(ppr.Value.X, ppr.Value.Y), 0, 0, 0);
            pl.AddVertexAt(1, new Point2d(ppr.Value.X, ppr.Value.Y), 0, 0, 0);
            var jig = new BulgePolyJig(pl, ed.CurrentUserCoordinateSystem) { last = ppr.Value };
            while (true)
            {
                var res = ed.Drag(jig);
                if (res.Status == PromptStatus.Keyword) continue;
                if (res.Status != PromptStatus.OK) break;
                pl.AddVertexAt(pl.NumberOfVertices, new Point2d(jig.last.X, jig.last.Y), 0, 0, 0);
            }
            pl.RemoveVertexAt(pl.NumberOfVertices - 1);
            if (pl.NumberOfVertices < 2) return null;
            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                var ms = (BlockTableRecord)tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(doc.Database), OpenMode.ForWrite);
                ms.AppendEntity(pl);
                tr.AddNewlyCreatedDBObject(pl, true);
                tr.Commit();
            }
            return pl;
        }
    }
}
