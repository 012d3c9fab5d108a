/*
 * Previews objects moved from basePoint to the cursor, without rotation. The collection is copied
 * into a list once in the constructor. Each sample stores the cursor in dragPoint, and each draw
 * moves every entity by the vector from basePoint to dragPoint.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using System.Collections.Generic;
using System.Linq;

namespace lorlaVik.AutoCad
{
    public class CopyJig : DrawJig
    {
        public Point3d basePoint;
        public Point3d dragPoint;
        private List<Entity> entities;
        private JigPromptPointOptions options;
        public CopyJig(DBObjectCollection ents, Point3d _basePoint, JigPromptPointOptions _options)
        {
            basePoint = _basePoint;
            entities = ents.ToList<Entity>();
            options = _options;
        }
        protected override bool WorldDraw(WorldDraw draw)
        {
            WorldGeometry geo = draw.Geometry;
            Matrix3d xform = Matrix3d.Displacement(basePoint.GetVectorTo(dragPoint));
            geo.PushModelTransform(xform);

            foreach (Entity ent in entities)
                geo.Draw(ent);
            geo.PopModelTransform();
            return true;
        }

        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            PromptPointResult result = prompts.AcquirePoint(options);
            // Any status other than OK, such as pressing Esc, cancels the jig instead of storing a
            // point.
            if (result.Status != PromptStatus.OK) return SamplerStatus.Cancel;
            dragPoint = result.Value;
            return SamplerStatus.OK;
        }
    }
}
