/*
 * Three AutoCAD DrawJig classes preview entities while the user picks a point. In each one,
 * Sampler asks for a point with its stored prompt options, returns Cancel on any status other than
 * OK, and otherwise stores the point. WorldDraw then draws the entities again for that point. The
 * first two classes move a whole collection by the picked point, taken as a vector from the world
 * origin. The third draws offset copies of curves on whichever side of the nearest curve the
 * cursor lies, and its static OffsetGetPoint runs that jig through Editor.Drag and returns the
 * picked point through a ref parameter.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using System;
using AcApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace lorlaVik.AutoCad {
    /// <summary>
    /// Draws the objects in jigdbs as given, without cloning them, so a transform set on the
    /// preview changes the same objects the caller holds.
    /// </summary>
    public class InsertTalbeJig : DrawJig {
        private Random rand = new Random();
        public Point3d DragPoint;
        private JigPromptPointOptions moptions;
        public Table JigTable;
        public DBObjectCollection jigdbs;
        public InsertTalbeJig(JigPromptPointOptions options, DBObjectCollection dbs) {
            Editor ed = AcApp.DocumentManager.MdiActiveDocument.Editor;
            moptions = options;
            jigdbs = dbs;
        }
        protected override bool WorldDraw(WorldDraw draw) {
            Editor ed = AcApp.DocumentManager.MdiActiveDocument.Editor;
            WorldGeometry geo = draw.Geometry;
            if (geo != null) {
                // Only X and Y of the drag point are used, so the preview keeps the entities' own
                // Z: a pick at (10,5,3) shifts everything by (10,5,0).
                geo.PushModelTransform(Matrix3d.Displacement(new Vector3d(DragPoint.X, DragPoint.Y, 0)));
                foreach (DBObject dbobj in jigdbs) {
                    Entity ent = dbobj as Entity;
                    geo.Draw(ent.Drawable);
                }
                geo.PopModelTransform();
            }

            return true;
        }

        protected override SamplerStatus Sampler(JigPrompts prompts) {
            PromptPointResult dres = prompts.AcquirePoint(moptions);
            if (dres.Status != PromptStatus.OK)
                return SamplerStatus.Cancel;
            else {
                DragPoint = dres.Value;
                return SamplerStatus.OK;
            }
        }
    }
    public class JigGetPoint : DrawJig {
        private Random rand = new Random();

        public Point3d dragPoint;
        public Point3d basePoint;
        JigPromptPointOptions moptions;

        public DBObjectCollection IncreaseEnts;

        private Matrix3d XForm;
        public Matrix3d UCS = AcApp.DocumentManager.MdiActiveDocument.Editor.CurrentUserCoordinateSystem;

        /// <summary>
        /// Clones each input entity, so the preview never changes the originals. basePoint is
        /// converted from UCS to WCS with the editor's UCS matrix as it stands at construction.
        /// </summary>
        public JigGetPoint(DBObjectCollection in_IncreaseEnts, Point3d bspt, JigPromptPointOptions options) {
            moptions = options;
            IncreaseEnts = new DBObjectCollection();
            foreach (DBObject dbo in in_IncreaseEnts) IncreaseEnts.Add(dbo.Clone() as Entity);
            this.basePoint = bspt.TransformBy(UCS);
        }

        protected override bool WorldDraw(WorldDraw draw) {
            Editor ed = AcApp.DocumentManager.MdiActiveDocument.Editor;
            WorldGeometry geo = draw.Geometry;
            if (geo != null) {
                // The offset is the drag point measured from the world origin, including Z, so
                // entities built around the origin appear under the cursor.
                geo.PushModelTransform(Matrix3d.Displacement(dragPoint.GetAsVector()));
                foreach (DBObject dbobj in IncreaseEnts) {
                    Entity ent = dbobj as Entity;
                    if (ent == null)
                        continue;
                    geo.Draw(ent);
                }
                geo.PopModelTransform();
            }
            return true;
        }

        protected override SamplerStatus Sampler(JigPrompts prompts) {
            PromptPointResult dres = prompts.AcquirePoint(moptions);
            if (dres.Status != PromptStatus.OK) {
                return SamplerStatus.Cancel;
            } else {
                dragPoint = dres.Value;
                // XForm records the move from basePoint to the cursor. For example, base (1,1,0)
                // and drag (4,5,0) give a displacement of (3,4,0).
                XForm = Matrix3d.Displacement(basePoint.GetVectorTo(dragPoint));
                return SamplerStatus.OK;
            }
        }
    }
    public class JigOffsetGetPoint : DrawJig {
        public Point3d dragPoint;
        JigPromptPointOptions moptions;

        public DBObjectCollection IncreaseEnts;


        /// <summary>
        /// vie selects one of two prompt texts. AllowNone lets Enter end the prompt. pt is written
        /// only when Drag returns OK, so the caller's value is kept on cancel or Enter.
        /// </summary>
        public static PromptStatus OffsetGetPoint(DBObjectCollection objs, ref Point3d pt, bool vie = true) {
            Document doc = AcApp.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            PromptPointOptions ppo = new PromptPointOptions(vie ? "\nChọn phía offset " : "\nSelect side to offset ");
            ppo.AllowNone = true;
            JigOffsetGetPoint jigclass = new JigOffsetGetPoint(objs, JigUtilities.ToJPPO(ppo), false, true);
            PromptResult pr = ed.Drag(jigclass);
            if (pr.Status == PromptStatus.OK)
                pt = jigclass.dragPoint;
            return pr.Status;
        }
        bool individual = false;
        bool EndLine = false;
        /// <summary>
        /// Each input is cloned, so the offset previews are built from copies and not from the
        /// caller's objects.
        /// </summary>
        public JigOffsetGetPoint(DBObjectCollection in_IncreaseEnts, JigPromptPointOptions options, bool _individual = false, bool _endline = false) {
            individual = _individual;
            EndLine = _endline;
            moptions = options;
            IncreaseEnts = new DBObjectCollection();
            foreach (DBObject dbo in in_IncreaseEnts) IncreaseEnts.Add(dbo.Clone() as Entity);
        }

        /// <summary>
        /// The closest point on the curve nearest the cursor becomes the rubber-band base, and its
        /// distance to the cursor is the offset distance. Any exception here is swallowed and the
        /// frame still returns true.
        /// </summary>
        protected override bool WorldDraw(WorldDraw draw) {
            try {
                WorldGeometry geo = draw.Geometry;
                if (geo == null)
                    return false;
                Curve crvs = Dists.Nearest(IncreaseEnts, dragPoint) as Curve;
                var np = crvs.GetClosestPointTo(dragPoint, false);
                moptions.BasePoint = np;
                moptions.UseBasePoint = true;
                moptions.Cursor = CursorType.RubberBand;
                double kc = np.DistanceTo(dragPoint);
                // Within 0.001 of the curve the offset is effectively zero, so the unchanged
                // clones are drawn instead.
                if (kc < 0.001) {
                    foreach (DBObject dbobj in IncreaseEnts)
                        geo.Draw(dbobj as Drawable);
                    return true;
                }
                // Group mode picks the side once, from the nearest curve. It offsets that curve by
                // +kc and -kc and keeps the sign whose copy lies closer to the cursor. For
                // example, with kc 2, if the +2 copy is 3 away and the -2 copy touches the cursor,
                // kc becomes -2 for every curve.
                if (!individual) {
                    Curve curve1 = Curves.GetFirstOffsetCurve(crvs, kc);
                    Curve curve2 = Curves.GetFirstOffsetCurve(crvs, -kc);
                    if (curve1 != null && curve2 != null) {
                        if (curve1.MinDist(dragPoint, false) > curve2.MinDist(dragPoint, false))
                            kc = -kc;
                        foreach (Curve ritemCrvs in IncreaseEnts) {
                            Curve ori = Curves.GetFirstOffsetCurve(ritemCrvs, kc);
                            if (ori != null) {
                                // Preview copies are given colour index 8.
                                ori.ColorIndex = 8;
                                geo.Draw(ori);
                            }

                        }
                    }
                } else {
                    // Individual mode lets each curve choose its own side at the same distance kc,
                    // so curves on opposite sides of the cursor both offset toward it. Items that
                    // are not curves are skipped.
                    foreach (DBObject item in IncreaseEnts) {
                        Curve curve_o = item as Curve;
                        if (curve_o == null)
                            continue;

                        Curve curve1 = Curves.GetFirstOffsetCurve(curve_o, kc);
                        Curve curve2 = Curves.GetFirstOffsetCurve(curve_o, -kc);
                        Curve _curve = curve1;
                        if (curve2.MinDist(dragPoint, false) < curve1.MinDist(dragPoint, false))
                            _curve = curve2;
                        if (_curve != null) {
                            _curve.ColorIndex = 8;
                            geo.Draw(_curve);
                        }
                    }
                }
            } catch { }
            return true;
        }

        protected override SamplerStatus Sampler(JigPrompts prompts) {
            // moptions carries the BasePoint last set by WorldDraw, so the rubber band starts from
            // the most recent nearest point.
            PromptPointResult dres = prompts.AcquirePoint(moptions);
            if (dres.Status != PromptStatus.OK) {
                return SamplerStatus.Cancel;
            } else {
                dragPoint = dres.Value;
                return SamplerStatus.OK;
            }
        }
    }

}
